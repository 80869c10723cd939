' Lists the purchase orders, or their line items, that belong to the requisition whose ID is held
' in the session key RecordLockRequisitionID, and links to that requisition's other pages.
' Page_Load translates captions on first load. It then counts the requisition's worklogs,
' attachments, approvals, purchase orders and associations through a late-bound object and writes
' each count onto a navigation button, and finally calls BindData. BindData reads the ShowAllPOs
' and ShowAllPOItems session flags, which the toolbar handlers switch, to choose which query to
' run and which code-built grid columns to show. Grid clicks and navigation handlers hand state to
' other pages through session keys and then redirect. In most routines, when the session value
' Tracing is "False", errors jump to an empty ErrorHandler label and end the routine silently.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class RequisitionPurchaseOrders
    Inherits System.Web.UI.Page
	#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents DurationLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Grid whose columns BindData builds in code on every bind, with either one row per purchase
    ''' order or one row per line item. Its button columns post back commands that DataGrid1_Click
    ''' handles.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Shows either the "displaying X-Y of N" range for the current grid page or the empty-result
    ''' message set by BindData.
    ''' </summary>
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.HyperLink
    ''' <summary>
    ''' Page heading that Page_Load fills with the translated title followed by the requisition ID
    ''' from the session.
    ''' </summary>
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Switches the grid to the line item view by setting ShowAllPOItems and rebinding.
    ''' </summary>
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Switches the grid back to the purchase order list by setting ShowAllPOs and rebinding.
    ''' </summary>
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents CurrentIncidentID As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Purchase order navigation button. When there is at least one purchase order, Page_Load
    ''' replaces its caption with the purchase order count.
    ''' </summary>
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Worklog navigation button. Its caption becomes the worklog count when the requisition has
    ''' worklogs.
    ''' </summary>
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents AuditButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Approvals navigation button, which Page_Load labels with the approval count.
    ''' </summary>
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyProblemRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ResolutionDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ProblemDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkAroundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorkAround As System.Web.UI.WebControls.TextBox
    Protected WithEvents RootCauseLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RootCause As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClosureSourceLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ClosureSource As System.Web.UI.WebControls.DropDownList
    Protected WithEvents WorkaroundDeterminedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorkAroundDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents KnownErrorCreatedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KnownErrorCreated As System.Web.UI.WebControls.TextBox
    Protected WithEvents KnowledgebaseEntryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KnowledgebaseEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents ResolutionDetailsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ResolutionDescription As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Starts a new purchase order for the current requisition.
    ''' </summary>
    Protected WithEvents AddResolution As System.Web.UI.WebControls.Button
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents Priority1Incidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Literal that receives raw client script, used to show the expired-license message box.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Runs on every request, including postbacks, so the five count queries and BindData run
    ''' before any click handler. A handler that rebinds therefore binds the grid a second time in
    ''' the same request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet
        ' When Tracing is "False", any runtime error jumps to ErrorHandler, leaving the page
        ' partly filled and showing no message; otherwise errors are raised as usual.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Applies a stored non-zero locale ID to the session so dates and numbers format for the
        ' user's culture. A missing or zero LCID keeps the current culture.
        If Not IsNothing(Session.Item("LCID")) Then If Session.Item("LCID") <> 0 Then Session.LCID = CInt(Session.Item("LCID"))
        ' Captions are translated only on the first request, because button and link texts are
        ' kept in view state and postbacks keep the translated text. English sessions keep the
        ' captions from the markup.
        If Session.Item("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        ' Set before the ID check so the heading appears even if the page stops early below.
        ' Phrases are looked up in application state under the language name followed by the
        ' English phrase, for example "French Purchase Orders for Requisition".
        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Purchase Orders for Requisition") & " " & Session.Item("RecordLockRequisitionID")
        Session.Remove("WorklogTimeEntryRedirect")

        Dim MyRequisitionID As Object
        MyRequisitionID = Session.Item("RecordLockRequisitionID")
        ' Without a requisition ID in the session, nothing is queried and the grid is never bound.
        If MyRequisitionID Is Nothing Then Exit Sub
        ' An ID of -1 marks an expired server license. A client-side VBScript MsgBox is written
        ' into ErrorMessage, and the page stops before running any query.
        Select Case MyRequisitionID
            Case -1
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Your current server license has expired. Please contact Contoso sales at 555-0100 or 555-0199, or visit our web site at http://www.contoso.example ") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
        End Select

        WorklogLabel.Text = Application.Item(Session.Item("Language") & " Purchase Orders for Requisition") & " " & Session.Item("RecordLockRequisitionID")

        If Page.IsPostBack = False Then
            Session.Remove("ShowAllPOs")
            Session.Remove("ShowAllPOItems")
            Session.Add("ShowAllPOs", "True")
            Session.Remove("LastPage")
            ' On first load the page returns to the purchase order list and records the referring
            ' page. With no referrer UrlReferrer is Nothing, and LastPage is left unset.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ds = New DataSet
        Dim I As Integer
        Dim MyWorklogs As Object

        ' Each count block creates a new late-bound object and calls EAGet with a table name, a
        ' column, a filter built from the requisition ID, 999, a sort order, and the caller's
        ' login type, login ID and session ID. Only the row count of the first returned table is
        ' used.
        MyWorklogs = CreateObject("BizClass.NET")
        ds = MyWorklogs.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session.Item("RecordLockRequisitionID"), 999, "RequisitionID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        I = ds.Tables(0).Rows.Count
        ' With zero rows the caption from the markup or Translate stays. One row uses the singular
        ' phrase and more rows the plural, in bold dark blue, so 3 worklogs show as "3 Worklogs"
        ' in the user's language.
        If ds.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Worklog")
            Else
                Worklogs.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Worklogs")
            End If
        End If


        ds.Dispose()
        MyWorklogs = Nothing

        MyWorklogs = CreateObject("BizClass.NET")
        ' The filter pairs the module name 'Requisition' with the requisition ID held in
        ' EAModuleID.
        ds = MyWorklogs.EAGet("Attachments", "EAModuleID", "EAModule = 'Requisition' and EAModuleID = " & Session.Item("RecordLockRequisitionID"), 999, "EAModuleID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            AttachmentsButton.ForeColor = Color.DarkBlue
            AttachmentsButton.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                AttachmentsButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Attachment")
            Else
                AttachmentsButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        MyWorklogs = Nothing

        MyWorklogs = CreateObject("BizClass.NET")
        ' Approvals use the same module-and-ID filter, and their count goes onto ResolutionButton.
        ds = MyWorklogs.EAGet("Approval", "ApprovalID", "EAModule = 'Requisition' and EAModuleID = " & Session.Item("RecordLockRequisitionID"), 999, "ApprovalID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ResolutionButton.ForeColor = Color.DarkBlue
            ResolutionButton.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ResolutionButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Approval")
            Else
                ResolutionButton.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        MyWorklogs = Nothing

        MyWorklogs = CreateObject("BizClass.NET")
        ' The purchase order count goes onto the ImpactedAreas button. This filter also requires
        ' EAModule = 'Requisition', which the grid query in BindData does not include.
        ds = MyWorklogs.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule = 'Requisition' and RequisitionID = " & Session.Item("RecordLockRequisitionID"), 999, "PurchaseOrderID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " P.O.")
            Else
                ImpactedAreas.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " P.O.'s")
            End If
        End If
        ds.Dispose()
        MyWorklogs = Nothing

        MyWorklogs = CreateObject("BizClass.NET")
        ' Associations are counted in both directions: rows where this requisition is the source
        ' module and rows where it is the associated module.
        ds = MyWorklogs.EAGet("Association", "AssociationID", "(EAModule = 'Requisition' and EAModuleID = " & Session.Item("RecordLockRequisitionID") & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & Session.Item("RecordLockRequisitionID") & ")", 999, "AssociationID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Association")
            Else
                Associations.Text = CStr(ds.Tables(0).Rows.Count) & " " & Application.Item(Session.Item("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        MyWorklogs = Nothing

        ' Binds the grid in the mode recorded in the session; on a first load this is the purchase
        ' order list set above.
        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Replaces control captions with the phrases stored in application state under the session
    ''' language plus the English text. If an error occurs with tracing off, the captions after the
    ''' failing line stay untranslated.
    ''' </summary>
    Private Sub Translate()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")

        Incident.Text = Application.Item(Session.Item("Language") & " Requisition")
        ImpactedAreas.Text = Application.Item(Session.Item("Language") & " Purchase Orders")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        ResolutionButton.Text = Application.Item(Session.Item("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        AddResolution.Text = Application.Item(Session.Item("Language") & " Create PO")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Requisition Console")
        ClearWorklog.Text = Application.Item(Session.Item("Language") & " Show POs")
        Priority1Incidents.Text = Application.Item(Session.Item("Language") & " My Pending Requisitions")

        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Start New Requisition")
        ClearWorklog.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteWorklog.Text = Application.Item(Session.Item("Language") & " Show Detailed POs")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old page index, so the new index is stored and
    ''' BindData runs again to show the requested page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub
    ''' <summary>
    ''' Handles the ButtonColumn commands raised by grid rows. The CommandName set on each column in
    ''' BindData selects the target page, and the chosen key is passed through the session before
    ''' the redirect.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal E As DataGridCommandEventArgs)

        Dim MyKey As String

        If E.CommandName = "LineItemID_Click" Then

            Dim MyLineItemID As String
            ' DataKeys is indexed by the row's position on the current grid page.
            MyLineItemID = DataGrid1.DataKeys.Item(E.Item.ItemIndex)
            Session.Remove("SelectedLineItem")
            Session.Add("SelectedLineItem", MyLineItemID)
            Session.Remove("RecordLockPurchaseOrderID")
            Session.Add("RecordLockPurchaseOrderID", DataGrid1.DataKeys.Item(0))
            Response.Redirect("PurchaseOrderLineItems.aspx")
        End If
        ' PurchaseOrderID_Click comes from the ID column in both grid views. The row's data key
        ' becomes RecordLockPurchaseOrderID for PurchaseOrder.aspx.
        If E.CommandName = "PurchaseOrderID_Click" Then

            MyKey = DataGrid1.DataKeys.Item(E.Item.ItemIndex)
            Session.Remove("RecordLockPurchaseOrderID")
            Session.Add("RecordLockPurchaseOrderID", MyKey)
            Response.Redirect("PurchaseOrder.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the current requisition. The ShowAllPOs flag lists purchase orders,
    ''' and the ShowAllPOItems flag lists the line items of all the requisition's purchase orders.
    ''' Each block queries through a late-bound object that returns an ADO Recordset, copies it into
    ''' UserResults, defines the columns and binds. When neither flag is "True", nothing is queried
    ''' or bound.
    ''' </summary>
    Sub BindData()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim myRecordset As New Recordset
        ' Used only for its Fill overload, which copies an ADO Recordset into a DataSet table
        ' named Results.
        Dim myCommand As New OleDbDataAdapter

        ' Bind Records to DataGrid Control
        Dim UserResults As DataSet
        UserResults = New DataSet

        '-Query Database
        '-Bind Data to DataGrid
        Dim MyAgentID As Object

        MyAgentID = Session.Item("RecordLockRequisitionID")
        If MyAgentID Is Nothing Then Exit Sub

        Dim sql As String, RecordCount As Object, bizObject As Object

        If Session.Item("ShowAllPOs") = "True" Then
            ' Selects the purchase orders whose RequisitionID matches the current requisition.
            sql = "RequisitionID > 0 and RequisitionID = " & MyAgentID


            Dim MyMaxRows As Object, MySortByField As Object, MySortByOrder As Object
            MyMaxRows = Session.Item("MaxRows")
            MySortByField = Session.Item("gbl_SortByField")
            MySortByOrder = Session.Item("gbl_SortByOrder")

            bizObject = CreateObject("EasyAccess.biz")
            myRecordset = bizObject.EAGet("PurchaseOrder", "PurchaseOrderID, Supplier, Status, OrderDate, Summary", sql, 999, "PurchaseOrderID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)


            ' RecordCount is read from the recordset before copying and is the total reported in
            ' NumFoundLabel. Items.Count below is only the number of rows on the current grid
            ' page.
            RecordCount = myRecordset.RecordCount
            myCommand.Fill(UserResults, myRecordset, "Results")
            ' Columns are added in code on every bind, so they are cleared first. Without this, a
            ' second BindData in the same request, as after a toolbar click, would repeat every
            ' column.
            DataGrid1.Columns.Clear()

            ' The first column is a link showing the purchase order ID; clicking it raises
            ' PurchaseOrderID_Click in DataGrid1_Click.
            Dim bcLineItem As New System.Web.UI.WebControls.ButtonColumn
            bcLineItem.HeaderText = Application.Item(Session.Item("Language") & " ID")
            bcLineItem.DataTextField = "PurchaseOrderID"
            bcLineItem.CommandName = "PurchaseOrderID_Click"
            bcLineItem.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(bcLineItem)

            Dim bcSupplier As New System.Web.UI.WebControls.BoundColumn
            bcSupplier.HeaderText = Application.Item(Session.Item("Language") & " Supplier")
            bcSupplier.DataField = "Supplier"
            DataGrid1.Columns.Add(bcSupplier)

            Dim bcStatus As New System.Web.UI.WebControls.BoundColumn
            bcStatus.HeaderText = Application.Item(Session.Item("Language") & " Status")
            bcStatus.DataField = "Status"
            DataGrid1.Columns.Add(bcStatus)

            Dim bcOrderDate As New System.Web.UI.WebControls.BoundColumn
            bcOrderDate.HeaderText = Application.Item(Session.Item("Language") & " Order Date")
            bcOrderDate.DataField = "OrderDate"
            DataGrid1.Columns.Add(bcOrderDate)


            Dim bcSummary As New System.Web.UI.WebControls.BoundColumn
            bcSummary.HeaderText = Application.Item(Session.Item("Language") & " Summary")
            bcSummary.DataField = "Summary"
            DataGrid1.Columns.Add(bcSummary)

            DataGrid1.DataSource = UserResults.Tables(0)
            DataGrid1.DataBind()

            ' With no rows, the grid and page label are hidden. If the session's
            ' gbl_SearchCriteriaString starts with "1=2", the count label is blanked instead of
            ' showing the no-purchase-orders message.
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                    NumFoundLabel.Text = ""
                Else
                    NumFoundLabel.Text = Application.Item(Session.Item("Language") & "  No Purchase Orders for this Requisition.")
                    NumFoundLabel.ForeColor = Color.White
                End If
            Else
                ' Page numbers are shown one-based, so CurrentPageIndex 0 of a 2-page result reads
                ' "Viewing Page 1 of 2".
                PageLabel1.Text = Application.Item(Session.Item("Language") & "Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                DataGrid1.Visible = True
                Dim PageStart As Integer
                Dim PageEnd As Integer
                ' The row range counts 20 rows per page. On CurrentPageIndex 1 with 7 rows shown,
                ' PageStart is (2*20)-19 = 21 and PageEnd is 21+7-1 = 27, which gives "21-27 of
                ' 27" when RecordCount is 27.
                PageStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
                PageEnd = (PageStart + DataGrid1.Items.Count) - 1
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & "  Displaying") & " " & PageStart & "-" & PageEnd & " " & Application.Item(Session.Item("Language") & "  of ") & " " & RecordCount & Application.Item(Session.Item("Language") & " Purchase Orders Found")
                NumFoundLabel.ForeColor = Color.White
            End If
        End If

        If Session.Item("ShowAllPOItems") = "True" Then
            ' Line items are matched through a subquery on the PurchaseOrder table, so each line
            ' item of each purchase order with this RequisitionID is listed, ordered by purchase
            ' order.
            sql = "PurchaseOrderID in (select PurchaseOrderID from PurchaseOrder where RequisitionID = " & MyAgentID & ")"


            Dim MyMaxRows As Object, MySortByField As Object, MySortByOrder As Object
            MyMaxRows = Session.Item("MaxRows")
            MySortByField = Session.Item("gbl_SortByField")
            MySortByOrder = Session.Item("gbl_SortByOrder")

            bizObject = CreateObject("EasyAccess.biz")
            myRecordset = bizObject.EAGet("LineItem", "*", sql, 999, "PurchaseOrderID, LineItemID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            RecordCount = myRecordset.RecordCount
            myCommand.Fill(UserResults, myRecordset, "Results")
            ' Cleared for the same reason as in the purchase order view, so switching views
            ' replaces the columns instead of adding to them.
            DataGrid1.Columns.Clear()

            Dim bcPurchaseOrderID As New System.Web.UI.WebControls.ButtonColumn
            bcPurchaseOrderID.HeaderText = Application.Item(Session.Item("Language") & " PurchaseOrderID")
            bcPurchaseOrderID.DataTextField = "PurchaseOrderID"
            bcPurchaseOrderID.CommandName = "PurchaseOrderID_Click"
            bcPurchaseOrderID.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(bcPurchaseOrderID)

            ' The LineItemID link raises LineItemID_Click, which opens
            ' PurchaseOrderLineItems.aspx.
            Dim bcLineItemDescription As New System.Web.UI.WebControls.ButtonColumn
            bcLineItemDescription.HeaderText = Application.Item(Session.Item("Language") & " Line Item")
            bcLineItemDescription.DataTextField = "LineItemID"
            bcLineItemDescription.CommandName = "LineItemID_Click"
            bcLineItemDescription.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(bcLineItemDescription)


            Dim bcStatus As New System.Web.UI.WebControls.BoundColumn
            bcStatus.HeaderText = Application.Item(Session.Item("Language") & " Status")
            bcStatus.DataField = "Status"
            DataGrid1.Columns.Add(bcStatus)

            Dim bcPartNumber As New System.Web.UI.WebControls.BoundColumn
            bcPartNumber.HeaderText = Application.Item(Session.Item("Language") & " Part Number")
            bcPartNumber.DataField = "PartNumber"
            DataGrid1.Columns.Add(bcPartNumber)

            Dim bcQuantityRequested As New System.Web.UI.WebControls.BoundColumn
            bcQuantityRequested.HeaderText = Application.Item(Session.Item("Language") & " Quantity Requested")
            bcQuantityRequested.DataField = "QuantityRequested"
            DataGrid1.Columns.Add(bcQuantityRequested)

            Dim bcCost As New System.Web.UI.WebControls.BoundColumn
            bcCost.HeaderText = Application.Item(Session.Item("Language") & " Cost")
            ' The Cost header is bound to the Amount field of the line item row.
            bcCost.DataField = "Amount"
            DataGrid1.Columns.Add(bcCost)


            DataGrid1.DataSource = UserResults.Tables(0)
            DataGrid1.DataBind()

            ' Empty-result handling mirrors the purchase order view, with black label text instead
            ' of white.
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                    NumFoundLabel.Text = ""
                Else
                    NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Line Items for this Requisition.")
                    NumFoundLabel.ForeColor = Color.Black
                End If
            Else
                PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & Application.Item(Session.Item("Language") & " of ") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                DataGrid1.Visible = True
                Dim PageStart As Integer
                Dim PageEnd As Integer
                ' Uses the same 20-rows-per-page range arithmetic as the purchase order view.
                PageStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
                PageEnd = (PageStart + DataGrid1.Items.Count) - 1
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & PageStart & " - " & PageEnd & Application.Item(Session.Item("Language") & " of ") & " " & RecordCount & Application.Item(Session.Item("Language") & " Line Items Found")
                NumFoundLabel.ForeColor = Color.Black
            End If
        End If


        ' Releases the adapter and the late-bound object once binding has finished. This is
        ' reached only when no error jumped to the handler.
        myCommand.Dispose()
        bizObject = Nothing
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Abandon runs before the redirect because Response.Redirect ends the request, and code after
    ''' it does not run.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub
    ''' <summary>
    ''' Returns the server time from a late-bound object. With tracing off, an error returns the
    ''' default Date value because the function result is never assigned.
    ''' </summary>
    Function GetServerTime() As Date
        Dim MyEA As Object
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        MyEA = CreateObject("EasyAccess.biz")
        GetServerTime = MyEA.GetServerTime
        MyEA = Nothing

        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' The target console page comes from the session value ConsolePage.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect(Session.Item("ConsolePage"))

ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionAssociations.aspx")

ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangeProfile.aspx")

ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Only ShowAllPOItems is left set. BindData then rebinds, because Page_Load already bound the
    ''' purchase order list in this request.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("ShowAllPOs")
        Session.Remove("ShowAllPOItems")
        Session.Add("ShowAllPOItems", "True")
        BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns to the purchase order list by leaving only ShowAllPOs set and rebinding over the
    ''' grid Page_Load already bound.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("ShowAllPOs")
        Session.Remove("ShowAllPOItems")
        Session.Add("ShowAllPOs", "True")
        BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' LDAP logins check permissions under the login type name instead of the given agent ID. With
    ''' tracing off, an error returns False, the default Boolean.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim MyEA As Object
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        MyEA = CreateObject("EasyAccess.biz")
        CheckPermissions = MyEA.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        MyEA = Nothing

ErrorHandler:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Redirects to this same page, so the request arrives as a first load. The view resets to the
    ''' purchase order list, and LastPage is recorded again.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionPurchaseOrders.aspx")

ErrorHandler:
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionAttachments.aspx")

ErrorHandler:
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionApprovals.aspx")

ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionConsole.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets MyRequisitionsRedirect to True and MyPendingRequisitionsRedirect to False before
    ''' opening the search page; Priority1Incidents_Click writes the opposite pair.
    ''' </summary>
    Private Sub MyProblemRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyProblemRequests.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Calls ClearPurchaseOrderDirtyData on a new bizClass instance, then passes the requisition ID
    ''' to PurchaseOrder.aspx through CreatePOforRequisition.
    ''' </summary>
    Private Sub AddResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddResolution.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim MyIncident As New bizClass
        MyIncident.ClearPurchaseOrderDirtyData()
        MyIncident = Nothing

        Session.Remove("CreatePOforRequisition")
        Session.Add("CreatePOforRequisition", Session.Item("RecordLockRequisitionID"))
        Response.Redirect("PurchaseOrder.aspx")

ErrorHandler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("RequisitionWorklog.aspx")

ErrorHandler:
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Requisition.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses the opposite flag pair to MyProblemRequests_Click: pending requisitions True and my
    ''' requisitions False.
    ''' </summary>
    Private Sub Priority1Incidents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Priority1Incidents.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets StartNewRequisition to "True" before opening Requisition.aspx; Incident_Click opens the
    ''' same page without setting this flag.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")

ErrorHandler:
    End Sub

End Class
