' Runs a purchase-order search page. Page_Load checks the session and the user's permission, fills
' the filter dropdowns once, decides whether to blank the grid, and ends in BindData.
' QuickSearch_Click turns the filled-in fields into a SQL condition, stores it in
' Session("gbl_PurchaseOrderSearchCriteriaString") and rebinds. BindData, SortResults and
' DataGrid1_Paged all read and write session keys for the criteria, sort column, sort order and
' page. The tier dropdowns cascade, so each choice refills the lists below it. Clicking an ID
' stores it in Session("RecordLockPurchaseOrderID"), which SetLoginView uses to enable and count
' the related links.
Option Explicit On

Imports System.Data
Imports System.Web.UI.WebControls
Imports ADODB
Imports Microsoft.VisualBasic

''' <summary>
''' Web form code-behind; every handler shares state only through Session and Application values and
''' the server controls, so the order in which handlers set and clear session keys decides what the
''' next request sees.
''' </summary>
Public Class ServiceRequestPurchaseOrderSearch
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs before Page_Load on every request; it only forwards to the designer's empty
    ''' InitializeComponent.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, first load and postback alike. After the guards it fills only those
    ''' lists that are still empty, rejects a malformed date, chooses a starting condition, may
    ''' blank the grid, refreshes the link buttons, and finally rebinds the grid from the criteria
    ''' held in the session. A click handler such as QuickSearch_Click runs after this method in the
    ''' same postback, so it sees the grid already bound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objRS As Recordset
        Dim ds As DataSet
        Dim dr As DataRow

        ' With tracing off, any runtime error jumps to the PageError label at the end, which
        ' silently skips every remaining step. With tracing on, errors are not trapped, so they
        ' surface as normal exceptions.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' A missing LoggedIn value means the session has expired or was never started, so the user
        ' is sent to the login page with a flag saying why.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Applies the stored locale identifier to the session so that locale-sensitive conversions
        ' in this request follow the user's setting. A stored value of zero leaves the default
        ' locale in place.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' Only on the first GET is the referring URL recorded as LastPage. It is removed first so
        ' that a stale value does not survive when the browser sends no referrer.
        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        ' The login ID has its quotes doubled before being passed on. A user without Read
        ' permission on the Requisition module is sent to their console page instead of seeing the
        ' search.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If

        Me.QuickSearch.ToolTip = "Click here to perform the Search"

        ' Labels are translated only on the first GET. Text set here is kept in view state, so
        ' later postbacks keep the translated captions without another lookup.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        objRS = New Recordset
        ds = New DataSet

        ' The Product list is built only while it is empty; after the first load, view state keeps
        ' its items. The leading blank item stands for "no filter", because QuickSearch_Click
        ' trims the selected value and skips it when empty.
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            Dim objBF As Object
            objBF = CreateObject("BizClass.NET")
            ' The where clause takes categorizations for the Requisition module or with no module,
            ' and either with no company or with a company that is a group the login belongs to.
            ' The trailing "Group by Product" collapses duplicate rows, so each product appears
            ' once.
            ds = objBF.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each dr In ds.Tables(0).Rows
                Product.Items.Add(dr("Product").ToString)
            Next
            ds.Dispose()
        End If

        Status.ToolTip = "Please select the Status"

        ' The Status list is filled once from the recordset that getStatusList returns for the
        ' PurchaseOrder module. A blank first entry again means "any status".
        If Status.Items.Count < 1 Then

            Dim oBiz As Object
            oBiz = CreateObject("EasyAccess.biz")

            objRS = oBiz.getStatusList("PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Clear()

            Status.Items.Add(" ")
            objRS.Sort = "Status Asc"
            ' MoveFirst is called only when rows exist, because moving on an empty recordset
            ' raises an error. An empty result leaves only the blank entry in the list.
            If objRS.EOF = False Then
                objRS.MoveFirst()
            End If

            Do While objRS.EOF = False
                ' Null statuses are skipped so that no empty entry beyond the leading blank
                ' appears in the list.
                If IsDBNull(objRS.Fields("Status").Value) = False Then
                    Status.Items.Add(objRS.Fields("Status").Value) 'Place results in Select Statement
                End If
                objRS.MoveNext()
            Loop
            objRS.Close()
            oBiz = Nothing
        End If

        ' Each Supplier item shows the company name and carries the company ID as its value.
        ' QuickSearch_Click filters on the item's Text, so the search compares supplier names, not
        ' IDs.
        If Supplier.Items.Count < 1 Then
            Supplier.Items.Add(New ListItem("", ""))
            Dim objBF As Object
            objBF = CreateObject("BizClass.NET")
            ds = objBF.EAGet("Company", "CompanyName, CompanyID", "1=1", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each dr In ds.Tables(0).Rows
                Supplier.Items.Add(New ListItem(dr("CompanyName").ToString, dr("CompanyID").ToString))
            Next
            ds.Dispose()
        End If

        If AttentionTo.Items.Count < 1 Then
            AttentionTo.Items.Add(" ")
            Dim objBF As Object
            objBF = CreateObject("BizClass.NET")

            If IsNothing(Session("PurchaseOrderAttentionToSearchCriteria")) Then
                Session.Add("PurchaseOrderAttentionToSearchCriteria", "1=1")
            End If

            ' Contact logins, plain or LDAP, may only pick themselves, so the query is limited to
            ' their own ContactID. Every other login type gets all contacts.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ds = objBF.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ds = objBF.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If


            For Each dr In ds.Tables(0).Rows
                ' Rows with a null ContactID are skipped, since they would produce empty entries
                ' after the blank placeholder.
                If IsDBNull(dr("ContactID")) = False Then
                    AttentionTo.Items.Add(New ListItem(dr("ContactID").ToString))
                End If
            Next
            ds.Dispose()
            objBF = Nothing
        End If

        If SupplierContact.Items.Count < 1 Then

            SupplierContact.Items.Add(" ")

            Dim objBF As Object
            objBF = CreateObject("BizClass.NET")

            If IsNothing(Session("PurchaseOrderSupplierContactSearchCriteria")) Then
                Session.Add("PurchaseOrderSupplierContactSearchCriteria", "1=1")
            End If

            ' Uses the same restriction as the AttentionTo list: a contact login sees only its own
            ' ID in the SupplierContact list.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ds = objBF.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ds = objBF.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If


            For Each dr In ds.Tables(0).Rows
                If IsDBNull(dr("ContactID")) = False Then
                    SupplierContact.Items.Add(New ListItem(dr("ContactID").ToString))
                End If
            Next
            ds.Dispose()
            objBF = Nothing
        End If

        ' SortBy and SortOrder share this one guard, so SortOrder is filled only when SortBy is
        ' being filled. Index 0 selects PurchaseOrderID and Desc as the defaults.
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
        ' A blank date is allowed. A non-empty date that IsDate rejects writes a client-side
        ' VBScript MsgBox into ErrorMessage and leaves before the grid is rebound. The message
        ' text comes from Application, keyed by the language plus a space and the English
        ' sentence.
        If OrderDate.Text <> "" And IsDate(OrderDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Order Date is not in the correct format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If ReceivingDate.Text <> "" And IsDate(ReceivingDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Received Date is not in the correct format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Restores the grid page the user last viewed, as saved by DataGrid1_Paged or BindData.
        If Not IsNothing(Session("PurchaseOrderSearchDatagridPage")) Then
            'Set DataGrid back to page #
            DataGrid1.CurrentPageIndex = CInt(Session("PurchaseOrderSearchDatagridPage"))
        End If

        ' An unassigned String compares equal to "" in VB, so these branches set the starting
        ' condition. On the first load after login, "1=1" (all rows) is used only if the user had
        ' left this page through GoneOut; otherwise "1=2" matches nothing. JustLoggedIn is then
        ' set to "False" so this choice happens once.
        Dim strSearchCriteria As String
        If Session("JustLoggedIn") = "True" Then
            If strSearchCriteria = "" Then
                If Session("GoneOut") = "True" Then
                    strSearchCriteria = "1=1"
                Else
                    strSearchCriteria = "1=2"
                End If
            End If
            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")
        Else
            If strSearchCriteria = "" Then
                strSearchCriteria = "1=1"
            End If
        End If

        ' Contact logins always get their own ContactID appended with " And ". For example, "1=1"
        ' becomes "1=1 And ContactID = 'x'" for login x.
        If Session("LoginType") = "Contact" Then
            If Len(strSearchCriteria) < 1 Then
                strSearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Else
                strSearchCriteria = strSearchCriteria & " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
        End If

        ' The grid is blanked and reset to page 0 unless the user is returning through GoneOut and
        ' nothing changed. It counts as changed when the stored criteria differ, when the stored
        ' sort field differs from the selected one (ignoring a stored CompanyName or a selected
        ' Department), or when the first three letters of the sort orders differ. For example,
        ' stored "Desc" against selected "Asc" compares "Des" with "Asc" and clears the grid.
        If Session("GoneOut") <> "True" And (Session("gbl_PurchaseOrderSearchCriteriaString") <> strSearchCriteria Or (Session("gbl_PurchaseOrderSortByField") <> SortBy.SelectedItem.Text And Session("gbl_PurchaseOrderSortByField") <> "CompanyName" And SortBy.SelectedItem.Text <> "Department") Or Left(Session("gbl_PurchaseOrderSortByOrder"), 3) <> Left(SortOrder.SelectedItem.Text, 3)) Then
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()
            PageLabel1.Text = ""
            PageLabel1.Visible = False
            DataGrid1.Visible = False
        End If

        ' A redirect flag replaces the whole condition with an open-items filter: agents see items
        ' assigned to them, and other logins see their own ContactID. The flag is then reset to
        ' "False" so it applies to one load only.
        If Session("OpenIncidentRedirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                strSearchCriteria = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                strSearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            End If

            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
        End If

        ' Works like the open-items redirect above, but adds Priority = 1. Agents see every
        ' priority-1 open item, and other logins only their own.
        If Session("Priority1Redirect") = "True" Then
            If Session("LoginType") = "Agent" Then
                strSearchCriteria = "Priority = 1 And (Status <> 'Closed' and Status <> 'Resolved')"
            Else
                strSearchCriteria = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            End If


            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "False")
        End If

        ' GoneOut and InitialLoad are reset only after the checks above have read them. Resetting
        ' earlier would make a returning user look like a fresh visitor.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' SetLoginView runs before BindData so the link buttons reflect the locked purchase order,
        ' if any, on every request.
        SetLoginView()

        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        ' Binds from the criteria saved in the session, not from the local strSearchCriteria.
        BindData()

PageError:
    End Sub

    ''' <summary>
    ''' Checks permission and both dates, then builds a condition by joining each non-empty filter
    ''' with " and ". Every text value has its single quotes doubled before being put inside SQL
    ''' quotes. The result is saved to the session, the page is reset to 0, the current form state
    ''' is saved through GoneOut, and the grid is rebound.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            ' The permission failure is shown as a client-side message instead of a redirect, so
            ' the user stays on the page.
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

        ' Clears the "my purchase orders" redirect flags so that a manual search is not overridden
        ' by them on later loads.
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "False")
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrder", "False")

        Dim SQLProductString As String

        If Trim(Me.PurchaseOrder.Text) <> "" Then
            ' The purchase order number is reduced to a number with Val and printed with Str,
            ' which puts a leading space before positive numbers. "123abc" gives "PurchaseOrderID
            ' =  123", and "abc" gives " 0", which matches only ID 0.
            SQLProductString = "PurchaseOrderID = " & Str(Val(Me.PurchaseOrder.Text))
        End If

        If Trim(Me.RequisitionID.Text) <> "" Then
            If SQLProductString = "" Then
                ' The leading % with no trailing one matches IDs that end with the typed text.
                ' Typing "42" matches "REQ-42" and "142" but not "420".
                SQLProductString = "RequisitionID Like '%" & Replace(Me.RequisitionID.Text, "'", "''") & "'"
            Else
                SQLProductString = SQLProductString & " and RequisitionID Like '%" & Replace(Me.RequisitionID.Text, "'", "''") & "'"
            End If
        End If

        ' A list with no selected item is skipped entirely, and the blank placeholder is skipped
        ' by the Trim check, so only a real choice adds a clause.
        If IsNothing(Me.AttentionTo.SelectedItem) = False Then
            If Trim(Me.AttentionTo.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "AttentionTo = '" & Replace(Me.AttentionTo.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and AttentionTo = '" & Replace(Me.AttentionTo.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.Supplier.SelectedItem) = False Then
            If Trim(Me.Supplier.SelectedItem.Text) <> "" Then
                If SQLProductString = "" Then
                    ' Supplier is matched by the item's Text, the company name, because the Value
                    ' holds the company ID.
                    SQLProductString = "Supplier = '" & Replace(Me.Supplier.SelectedItem.Text, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Supplier = '" & Replace(Me.Supplier.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.SupplierContact.SelectedItem) = False Then
            If Trim(Me.SupplierContact.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "SupplierContact = '" & Replace(Me.SupplierContact.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and SupplierContact = '" & Replace(Me.SupplierContact.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.Status.SelectedItem) = False Then
            If Trim(Me.Status.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "Status = '" & Replace(Me.Status.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Status = '" & Replace(Me.Status.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        ' The four tier lists map in order onto the columns Tier1 to Tier4: Product is Tier1,
        ' Version Tier2, Platform Tier3, and Database Tier4.
        If IsNothing(Me.Product.SelectedItem) = False Then
            If Trim(Me.Product.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "Tier1 = '" & Replace(Me.Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Tier1 = '" & Replace(Me.Product.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.Version.SelectedItem) = False Then
            If Trim(Me.Version.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "Tier2 = '" & Replace(Me.Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Tier2 = '" & Replace(Me.Version.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.Platform.SelectedItem) = False Then
            If Trim(Me.Platform.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "Tier3 = '" & Replace(Me.Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Tier3 = '" & Replace(Me.Platform.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If IsNothing(Me.Database.SelectedItem) = False Then
            If Trim(Me.Database.SelectedItem.Value) <> "" Then
                If SQLProductString = "" Then
                    SQLProductString = "Tier4 = '" & Replace(Me.Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    SQLProductString = SQLProductString & " and Tier4 = '" & Replace(Me.Database.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        ' Dates are matched from midnight to 23:59:59 of that day, written without zero padding.
        ' Day 7 of month 3 of year Y becomes "Y-3-7".
        If Me.OrderDate.Text <> "" Or Me.OrderDate.Text <> "" Then
            ' The date is checked again here because this handler can run without Page_Load having
            ' rejected it, for example after an earlier exit. An invalid date stops the search
            ' before any criteria are saved.
            If (IsNothing(OrderDate) = False) AndAlso ((IsDate(OrderDate.Text) = False) And Me.OrderDate.Text <> "") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Order Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            Dim strDate1, strDate1Formatted As String
            strDate1 = Me.OrderDate.Text

            ' CDate parses the text the same way IsDate accepted it, so after the check above it
            ' yields a Date whose parts are reassembled below.
            Dim datDate1 As Date = CDate(strDate1)

            strDate1Formatted = Year(datDate1) & "-" & Month(datDate1) & "-" & Day(datDate1)

            strDate1 = strDate1Formatted

            If SQLProductString = "" Then
                ' Both bounds sit on the same day, so the clause selects orders placed on that
                ' calendar day.
                SQLProductString = "OrderDate >= '" & strDate1 & "' And OrderDate <= '" & strDate1 & " 23:59:59'"
            Else
                SQLProductString = SQLProductString & " and OrderDate >= '" & strDate1 & "' And OrderDate <= '" & strDate1 & " 23:59:59'"
            End If
        End If
        ' The received date follows the same validate, reformat and whole-day range steps as the
        ' order date, applied to the ReceivingDate column.
        If Me.ReceivingDate.Text <> "" Or Me.ReceivingDate.Text <> "" Then
            If (IsNothing(ReceivingDate) = False) AndAlso ((IsDate(ReceivingDate.Text) = False) And Me.ReceivingDate.Text <> "") Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Receiving Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            Dim strDate1, strDate1Formatted As String
            strDate1 = Me.ReceivingDate.Text

            Dim datDate1 As Date = CDate(strDate1)

            strDate1Formatted = Year(datDate1) & "-" & Month(datDate1) & "-" & Day(datDate1)

            strDate1 = strDate1Formatted

            If SQLProductString = "" Then
                SQLProductString = "ReceivingDate >= '" & strDate1 & "' And ReceivingDate <= '" & strDate1 & " 23:59:59'"
            Else
                SQLProductString = SQLProductString & " and ReceivingDate >= '" & strDate1 & "' And ReceivingDate <= '" & strDate1 & " 23:59:59'"
            End If
        End If

        ' With no field filled in, "1=1" makes the search return every purchase order the back end
        ' allows.
        If SQLProductString = "" Then
            SQLProductString = "1=1"
        End If

        'Put SearchCriteria into Session Variable For Sorts and Paging
        Session.Remove("gbl_PurchaseOrderSearchCriteriaString")
        ' Saving the criteria lets later sorting, paging and Page_Load rebind without rebuilding
        ' them. Removing the stored sort field and order makes Page_Load's change test see a
        ' difference on the next request.
        Session.Add("gbl_PurchaseOrderSearchCriteriaString", SQLProductString)
        Session.Remove("gbl_PurchaseOrderSortByField")
        Session.Remove("gbl_PurchaseOrderSortByOrder")
        Session.Remove("PurchaseOrderSearchDatagridPage")
        ' Session keys compare without regard to case, so this resets the same page value that
        ' Page_Load and BindData read.
        Session.Add("PurchaseOrderSearchDataGridPage", 0)
        DataGrid1.CurrentPageIndex = 0


        ' GoneOut marks the session so that the next Page_Load keeps these results instead of
        ' blanking the grid. It must run before binding so that it records page 0.
        GoneOut() 'Remember Search Criteria
        PopulateTable()

PageError:
    End Sub

    ''' <summary>
    ''' Replaces each caption with the Application entry keyed by the session language, a space and
    ''' the English caption. For a language value "French", the Search button reads
    ''' Application("French Search"). A missing entry leaves the caption as Nothing.
    ''' </summary>
    Sub Translate()
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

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

PageError:

    End Sub

    ''' <summary>
    ''' Re-checks permission and then rebinds, so a user who loses Read rights between requests gets
    ''' a message instead of results.
    ''' </summary>
    Sub PopulateTable()
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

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

PageError:
    End Sub

    Private Sub WhiteBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("ServiceRequestPurchaseOrderAttachments.aspx")
    End Sub

    ''' <summary>
    ''' Sets each dropdown back to its first item, which is the blank placeholder, and blanks that
    ''' item's text and value. All text boxes and sort choices return to their defaults. The grid
    ''' and its labels are hidden, but the criteria saved in the session are left as they were.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If IsNothing(Me.Status.SelectedItem) = False Then
            Me.Status.SelectedIndex = 0
            Me.Status.SelectedItem.Text = ""
            Me.Status.SelectedItem.Value = ""
        End If

        If IsNothing(Me.Supplier.SelectedItem) = False Then
            Me.Supplier.SelectedIndex = 0
            Me.Supplier.SelectedItem.Text = ""
            Me.Supplier.SelectedItem.Value = ""
        End If

        If IsNothing(Me.SupplierContact.SelectedItem) = False Then
            Me.SupplierContact.SelectedIndex = 0
            Me.SupplierContact.SelectedItem.Text = ""
            Me.SupplierContact.SelectedItem.Value = ""
        End If

        If IsNothing(Me.AttentionTo.SelectedItem) = False Then
            Me.AttentionTo.SelectedIndex = 0
            Me.AttentionTo.SelectedItem.Text = ""
            Me.AttentionTo.SelectedItem.Value = ""
        End If

        If IsNothing(Me.Product.SelectedItem) = False Then
            Me.Product.SelectedIndex = 0
            Me.Product.SelectedItem.Text = ""
            Me.Product.SelectedItem.Value = ""
        End If

        If IsNothing(Me.Version.SelectedItem) = False Then
            Me.Version.SelectedIndex = 0
            Me.Version.SelectedItem.Text = ""
            Me.Version.SelectedItem.Value = ""
        End If

        If IsNothing(Me.Platform.SelectedItem) = False Then
            Me.Platform.SelectedIndex = 0
            Me.Platform.SelectedItem.Text = ""
            Me.Platform.SelectedItem.Value = ""
        End If

        If IsNothing(Me.Database.SelectedItem) = False Then
            Me.Database.SelectedIndex = 0
            Me.Database.SelectedItem.Text = ""
            Me.Database.SelectedItem.Value = ""
        End If

        Me.SortBy.SelectedIndex = 0
        Me.SortOrder.SelectedIndex = 0
        Me.OrderDate.Text = ""
        Me.ReceivingDate.Text = ""
        Me.PurchaseOrder.Text = ""
        Me.RequisitionID.Text = ""


        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

PageError:
    End Sub
    ''' <summary>
    ''' Returns the permission result from the business object. LDAP logins are checked under the
    ''' fixed IDs "LDAP-Agent" or "LDAP-Contact" rather than their own login. If an error is trapped
    ''' with tracing off, the function returns False, so an error counts as no permission.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim vOBJbiz As Object
        Dim vBoolean As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        vOBJbiz = CreateObject("EasyAccess.biz")
        vBoolean = vOBJbiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = vBoolean
        vOBJbiz = Nothing

PageError:
    End Function
    ''' <summary>
    ''' Enables the Line Items, Associations, Attachments and Preview links only when a purchase
    ''' order is locked in the session. When one is, it counts that order's line items, attachments
    ''' and associations, and shows any non-zero count in bold dark blue with a singular or plural
    ''' caption.
    ''' </summary>
    Function SetLoginView()
        Dim objDS As DataSet
        Dim bizObject As Object

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoginType") = "Contact" Then
        End If

        If Session("RecordLockPurchaseOrderID") Is Nothing Then
            Schedule.Enabled = False
            Associations.Enabled = False
            Whiteboard.Enabled = False
            PreviewPurchaseOrderButton.Enabled = False
        Else

            Schedule.Enabled = True
            Associations.Enabled = True
            Whiteboard.Enabled = True
            PreviewPurchaseOrderButton.Enabled = True

            objDS = New DataSet
            bizObject = CreateObject("BizClass.NET")
            ' The locked ID is placed in the condition without quotes, so it is treated as a
            ' number. With one row the caption reads "1 Line Item", and with three rows it reads
            ' "3 Line Items".
            objDS = bizObject.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objDS.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If objDS.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Item")
                Else
                    Schedule.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Items")
                End If
            End If

            'Count Attachments of the PurchaseOrder
            bizObject = CreateObject("BizClass.NET")
            ' Attachments are matched on EAModuleID instead of PurchaseOrderID, using the same
            ' locked ID.
            objDS = bizObject.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objDS.Tables(0).Rows.Count > 0 Then
                Whiteboard.ForeColor = Drawing.Color.DarkBlue
                Whiteboard.Font.Bold = True
                If objDS.Tables(0).Rows.Count = 1 Then
                    Whiteboard.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Whiteboard.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If

            End If

            objDS.Dispose()
            bizObject = Nothing

            bizObject = CreateObject("BizClass.NET")
            ' Counts association rows for the locked order; the caption here labels the link that
            ' opens the approvals page.
            objDS = bizObject.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objDS.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If objDS.Tables(0).Rows.Count = 1 Then
                    Associations.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = objDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If

            End If

            objDS.Dispose()
            bizObject = Nothing
        End If

PageError:
    End Function
    ''' <summary>
    ''' Accepts only the seven sort expressions the grid columns use, so any other value ends the
    ''' method without touching the session. Clicking the current sort column again flips the order
    ''' between Desc and Asc, while a new column keeps the current order. The stored column number
    ''' is the grid column index BindData uses to shade the header.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Select Case e.SortExpression
            Case "PurchaseOrderID", "PurchaseOrder", "Supplier", "Status", "OrderDate", "Tier1", "Summary"
            Case Else
                Exit Sub
        End Select

        ' Example: sorted by PurchaseOrderID Desc, a click on Status keeps Desc and stores column
        ' number 3. A second click on Status switches to Asc.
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
        ' The number is removed before one of the checks below re-adds it, so a stale index cannot
        ' outlive a column change.
        Session.Remove("PurchaseOrderSearchSortColumnNumber")

        If Session("PurchaseOrderSearchSortColumn") = "PurchaseOrderID" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 0)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "PurchaseOrder" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 1)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "Supplier" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 2)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "Status" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 3)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "OrderDate" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 4)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "Tier1" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 5)
        End If

        If Session("PurchaseOrderSearchSortColumn") = "Summary" Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 6)
        End If

        BindData()

PageError:

    End Sub

    ''' <summary>
    ''' Saves the new page index to the session before rebinding, because BindData reapplies the
    ''' stored page after it binds.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PurchaseOrderSearchDatagridPage")
        Session.Add("PurchaseOrderSearchDatagridPage", DataGrid1.CurrentPageIndex)

        BindData()

PageError:
    End Sub

    ''' <summary>
    ''' Handles the grid's ItemCommand. GoneOut runs first for every command, so the search state is
    ''' saved before any redirect.
    ''' </summary>
    Sub DataGrid1_Click(ByVal Sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        GoneOut()

        If e.CommandName = "PurchaseOrderID_Click" Then
            Dim objBizClass As New bizClass

            ' Called on a new bizClass instance before the chosen ID is stored and the user leaves
            ' for the purchase order page.
            objBizClass.ClearPurchaseOrderDirtyData()

            objBizClass = Nothing

            Dim strPurchaseOrderID As String
            ' The grid's DataKeys entry for the clicked row index gives that row's key, which is
            ' stored as the locked purchase order for the next pages.
            strPurchaseOrderID = CStr(Me.DataGrid1.DataKeys(e.Item.ItemIndex))

            Session.Remove("RecordLockPurchaseOrderID")
            Session.Add("RecordLockPurchaseOrderID", strPurchaseOrderID)

            Response.Redirect("ServiceRequestPurchaseOrder.aspx")
        End If

PageError:
    End Sub
    ''' <summary>
    ''' Queries purchase orders with the saved criteria and the saved sort, rebuilds every grid
    ''' column, binds, and then updates the page and count labels and shades the sorted column.
    ''' SortResults, DataGrid1_Paged, PopulateTable and Page_Load all end here.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim objDS As DataSet
        Dim column As BoundColumn
        Dim column1 As BoundColumn
        Dim column1b As BoundColumn
        Dim column2 As BoundColumn
        Dim column3 As ButtonColumn
        Dim numRows As Object
        Dim bizObject As Object
        Dim column5 As BoundColumn
        Dim column6 As BoundColumn


        Dim strSearchCriteria2 As String
        ' With no saved criteria, "1=2" returns nothing, and the label logic below uses that
        ' prefix to stay silent. The extra clause always limits results to positive IDs; "1=1"
        ' becomes "1=1 And PurchaseOrderID > 0".
        If CStr(Session("gbl_PurchaseOrderSearchCriteriaString")) <> "" Then
            strSearchCriteria2 = CStr(Session("gbl_PurchaseOrderSearchCriteriaString"))
        Else
            strSearchCriteria2 = "1=2"
        End If
        strSearchCriteria2 = strSearchCriteria2 & " And PurchaseOrderID > 0"


        numRows = Session("MaxRows")

        ' Defaults on first use are newest first: PurchaseOrderID, Desc, and column number 0.
        If IsNothing(Session("PurchaseOrderSearchSortOrder")) = True Then
            Session.Add("PurchaseOrderSearchSortOrder", "Desc")
        End If

        If IsNothing(Session("PurchaseOrderSearchSortColumn")) = True Then
            Session.Add("PurchaseOrderSearchSortColumn", "PurchaseOrderID")
        End If

        If IsNothing(Session("PurchaseOrderSearchSortColumnNumber")) = True Then
            Session.Add("PurchaseOrderSearchSortColumnNumber", 0)
        End If

        bizObject = CreateObject("BizClass.NET")
        ' Summary is cast and cut to at most 512 characters. The order-by text joins the stored
        ' column and order, for example "Status Desc".
        objDS = bizObject.EAGet("PurchaseOrder", "PurchaseOrderID, PurchaseOrder, Supplier, Status, OrderDate, Tier1, Left(Cast(Summary as varchar(512)), 512)  as Summary", strSearchCriteria2, numRows, Session("PurchaseOrderSearchSortColumn") & " " & Session("PurchaseOrderSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Columns are cleared and rebuilt on each bind so they never pile up. The order added here
        ' sets the indexes SortResults relies on: ID 0, Purchase Order 1, Supplier 2, Status 3,
        ' Order Date 4, Tier1 5, Summary 6.
        DataGrid1.Columns.Clear()

        ' A ButtonColumn renders each ID as a clickable control whose CommandName DataGrid1_Click
        ' checks.
        column3 = New ButtonColumn
        column3.HeaderText = Application.Item(Session("Language") & " ID")
        column3.DataTextField = "PurchaseOrderID"
        column3.CommandName = "PurchaseOrderID_Click"
        column3.SortExpression = "PurchaseOrderID"
        column3.ItemStyle.ForeColor = Drawing.Color.Blue

        DataGrid1.Columns.Add(column3)

        column5 = New BoundColumn
        column5.HeaderText = Application.Item(Session("Language") & " Purchase Order")
        column5.DataField = "PurchaseOrder"
        column5.SortExpression = "PurchaseOrder"

        DataGrid1.Columns.Add(column5)

        column = New BoundColumn

        column.HeaderText = Application.Item(Session("Language") & " Supplier")

        column.DataField = "Supplier"
        column.SortExpression = "Supplier"

        DataGrid1.Columns.Add(column)

        column6 = New BoundColumn
        column6.HeaderText = Application.Item(Session("Language") & " Status")
        column6.DataField = "Status"
        column6.SortExpression = "Status"
        DataGrid1.Columns.Add(column6)

        column1 = New BoundColumn
        column1.HeaderText = Application.Item(Session("Language") & " Order Date")
        column1.DataField = "OrderDate"
        column1.SortExpression = "OrderDate"

        DataGrid1.Columns.Add(column1)

        column1b = New BoundColumn

        column1b.HeaderText = Application.Item(Session("Language") & " Tier1")

        column1b.DataField = "Tier1"
        column1b.SortExpression = "Tier1"

        DataGrid1.Columns.Add(column1b)

        column2 = New BoundColumn

        column2.HeaderText = Application.Item(Session("Language") & " Summary") & "..."

        ' Summary has no SortExpression, so its header gives no sort command, although SortResults
        ' would accept "Summary".
        column2.DataField = "Summary"

        DataGrid1.Columns.Add(column2)

        DataGrid1.DataSource = objDS.Tables(0)
        DataGrid1.DataBind()
        ' numRows is reused to hold the number of rows returned, which becomes the total shown in
        ' the count label.
        numRows = objDS.Tables(0).Rows.Count

        ' An empty result resets the saved page to 0 so that a later search does not open on a
        ' page that no longer exists.
        If numRows = 0 Then
            Session.Remove("PurchaseOrderSearchDatagridPage")
            Session.Add("PurchaseOrderSearchDatagridPage", 0)
        End If

        If IsNothing(Session("PurchaseOrderSearchDatagridPage")) = False Then
            'Set DataGrid back to page #
            DataGrid1.CurrentPageIndex = CInt(Session("PurchaseOrderSearchDatagridPage"))
        End If

        ' When the grid shows nothing, a "1=2" condition means no search has been made yet, so no
        ' message is shown. Any other condition shows "No Search Results".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(strSearchCriteria2, 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else
            ' The page index is zero-based, so it is shown plus one: index 1 of 4 pages reads
            ' "Viewing Page 2 Of 4".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim integerPageStart As Integer
            Dim integerPageEnd As Integer
            ' The range assumes 20 rows per page. On page index 2 with 7 rows showing, the start
            ' is 3*20-19 = 41 and the end is 41+7-1 = 47, so the label reads "41-47 Of" the total.
            integerPageStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            integerPageEnd = integerPageStart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & integerPageStart & "-" & integerPageEnd & " " & Application.Item(Session("Language") & " Of") & " " & numRows
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        bizObject = Nothing

        ' Shades the header and cells of the column at the stored sort index.
        DataGrid1.Columns(CInt(Session("PurchaseOrderSearchSortColumnNumber"))).HeaderStyle.BackColor = Drawing.Color.Gainsboro

        DataGrid1.Columns(CInt(Session("PurchaseOrderSearchSortColumnNumber"))).ItemStyle.BackColor = Drawing.Color.Gainsboro

        objDS.Dispose()

PageError:
    End Sub
    ''' <summary>
    ''' Marks the session as having left the search, so the next Page_Load keeps the current
    ''' results. It also removes several leftover keys and saves both dates, the sort selections and
    ''' the grid page.
    ''' </summary>
    Sub GoneOut()
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("IncidentId")
        Session.Remove("Priority")
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Remove("OrderDate")
        Session.Add("OrderDate", OrderDate.Text)
        Session.Remove("ReceivingDate")
        Session.Add("ReceivingDate", ReceivingDate.Text)
        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
    End Sub
    ''' <summary>
    ''' Abandoning the session ends it, so the login page starts with no LoggedIn value.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")
PageError:
    End Sub
    ''' <summary>
    ''' Looks up the login's status first in Agents and, if there is no row, in LDAPLogin, returning
    ''' False only for a missing row or a "Logged Out" status. A null status counts as logged out in
    ''' Agents but as logged in for LDAPLogin.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim strAgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim objBiz As Object
        Dim objRS As Recordset

        objBiz = CreateObject("EasyAccess.biz")

        objRS = objBiz.EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If objRS.EOF Then
            StillLoggedIn = False
            objRS.Close()
            objBiz = Nothing

            objBiz = CreateObject("EasyAccess.biz")
            objRS = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRS.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(objRS.Fields("Status").Value) AndAlso objRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else
            objRS.MoveFirst()

            If IsDBNull(objRS.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If (objRS.Fields("Status").Value = "Logged Out") Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        End If
        objRS.Close()
        objBiz = Nothing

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
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Sets the "my purchase orders" flag and reloads this page so that a fresh request sees it.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
PageError:
    End Sub
    ''' <summary>
    ''' Sets the pending purchase orders flag and reloads this page in the same way.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
PageError:
    End Sub
    ''' <summary>
    ''' The StartNewPurchaseOrder flag is set before the redirect so that the purchase order page
    ''' can tell a new record from the locked one.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Session.Remove("StartNewPurchaseOrder")
        Session.Add("StartNewPurchaseOrder", "True")
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")
PageError:

    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")
    End Sub
    ''' <summary>
    ''' This link and the Associations link are usable only when SetLoginView found a locked
    ''' purchase order.
    ''' </summary>
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
    End Sub

    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    ''' <summary>
    ''' Refills the lists below Product. Version, Platform and Database are each reset to a lone
    ''' blank item, and then Version gets the versions for the chosen product, limited to
    ''' categorizations with no company or a company in the login's groups. Focus moves to Version
    ''' for the next choice.
    ''' </summary>
    Protected Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objDS2 As DataSet
        Dim ParameterArray(4) As Object
        Dim InitiatorItem As String

        InitiatorItem = (Me.Product.SelectedItem.Value)
        Me.Version.Items.Clear()
        Me.Version.Items.Add(" ")

        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If IsNothing(Me.Product.SelectedItem) = False Then
            Me.Version.Items.Clear()
            Me.Version.Items.Add(" ")
            Dim objDR2 As DataRow
            Dim tmp2 As String = ""

            Dim bizObject As Object
            bizObject = CreateObject("BizClass.NET")

            ' AND binds tighter than OR, so the inner part means (this product and no company) or
            ' (this product and a company in the user's groups), and both are limited by the
            ' module test.
            objDS2 = bizObject.EAGet("Categorizations", "Version", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objDR2 In objDS2.Tables(0).Rows
                If IsDBNull(objDR2("Version")) = False Then
                    ' Since rows come sorted by Version, equal values sit together, and comparing
                    ' each row with the previous one drops the repeats. Rows "1.0", "1.0", "2.0"
                    ' give the items " ", "1.0", "2.0".
                    If tmp2 <> objDR2("Version").ToString Then
                        Me.Version.Items.Add(objDR2("Version").ToString)
                    End If
                    tmp2 = objDR2("Version").ToString
                End If
            Next
            objDS2.Dispose()
            bizObject = Nothing

        End If
        SetFocus(Version)

PageError:
    End Sub
    ''' <summary>
    ''' Resets Platform and Database, then fills Platform with the platforms for the chosen product
    ''' and version, dropping adjacent duplicates the same way as the Version list.
    ''' </summary>
    Protected Sub Version_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If

        Dim objDS2 As DataSet
        Dim ParameterArray(4) As Object


        Me.Platform.Items.Clear()
        Me.Platform.Items.Add(" ")
        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If IsNothing(Me.Product.SelectedItem) = False And IsNothing(Me.Version.SelectedItem) = False Then
            Dim objDR2 As DataRow
            Dim tmp2 As String = ""

            Dim bizObject As Object
            bizObject = CreateObject("BizClass.NET")

            objDS2 = bizObject.EAGet("Categorizations", "Platform", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and (Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objDR2 In objDS2.Tables(0).Rows
                If IsDBNull(objDR2("Platform")) = False Then
                    If tmp2 <> objDR2("Platform").ToString Then
                        Me.Platform.Items.Add(objDR2("Platform").ToString)
                    End If
                    tmp2 = objDR2("Platform").ToString
                End If
            Next
            objDS2.Dispose()
            bizObject = Nothing
        End If
PageError:
    End Sub

    ''' <summary>
    ''' Resets Database, then fills it from the DB column for the chosen product, version and
    ''' platform, with the same company-group limit and duplicate skipping.
    ''' </summary>
    Protected Sub Platform_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If

        Dim objDS2 As Data.DataSet
        Dim ParameterArray(4) As Object


        Me.Database.Items.Clear()
        Me.Database.Items.Add(" ")

        If IsNothing(Me.Product.SelectedItem) = False And IsNothing(Me.Version.SelectedItem) = False And IsNothing(Me.Platform.SelectedItem) = False Then
            Dim objDR2 As DataRow
            Dim tmp2 As String = ""

            Dim bizObject As Object
            bizObject = CreateObject("BizClass.NET")

            objDS2 = bizObject.EAGet("Categorizations", "DB", "(EAModule='Requisition' or EAModule = '' or EAModule Is Null) and (Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "'  And Platform = '" & Replace(Me.Platform.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Me.Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            For Each objDR2 In objDS2.Tables(0).Rows
                If IsDBNull(objDR2("DB")) = False Then
                    If tmp2 <> objDR2("DB").ToString Then
                        Me.Database.Items.Add(objDR2("DB").ToString)
                    End If
                    tmp2 = objDR2("DB").ToString
                End If

            Next
            objDS2.Dispose()
            bizObject = Nothing
        End If
PageError:
    End Sub

    ''' <summary>
    ''' Rebuilds the SupplierContact list for the chosen supplier. The contact that was selected
    ''' stays as the first item, followed by a blank and then the contacts whose CompanyName equals
    ''' the supplier's name. An expired session is abandoned before the redirect.
    ''' </summary>
    Protected Sub Supplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Supplier.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objDS As DataSet
        Dim bizObject As Object = 0
        Dim tmp1 As String = ""
        Dim objDR2 As DataRow
        Dim tmp2 As String = ""

        If IsNothing(Me.Supplier.SelectedItem) = False Then
            If IsNothing(Me.SupplierContact.SelectedItem.Text) = False Then
                If Trim(Me.SupplierContact.SelectedItem.Text) <> "" Then
                    ' Example: with contact "ann" selected and supplier "Acme" picked, the list
                    ' becomes "ann", "", and then Acme's contact IDs.
                    tmp1 = Me.SupplierContact.SelectedItem.Text
                End If
            End If

            Me.SupplierContact.Items.Clear()
            Me.SupplierContact.Items.Add(tmp1)
            Me.SupplierContact.Items.Add("")


            bizObject = CreateObject("BizClass.NET")
            objDS = bizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Me.Supplier.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each objDR2 In objDS.Tables(0).Rows
                If IsDBNull(objDR2("ContactID")) = False Then
                    If tmp2 <> objDR2("ContactID").ToString Then
                        Me.SupplierContact.Items.Add(objDR2("ContactID").ToString)
                    End If
                    tmp2 = objDR2("ContactID").ToString
                End If
            Next
            objDS.Dispose()
            bizObject = Nothing

        End If
PageError:
    End Sub
    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Enabled only when SetLoginView finds a locked purchase order, so the preview page always
    ''' follows a chosen order.
    ''' </summary>
    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderPreview.aspx")
    End Sub

End Class
