' Loads the purchase order line item page. On every request it fills the Status and product
' dropdowns when they are empty, and it stops early with a script message box when the lock
' session value is -1. On the first request for a selected line item it copies that record into
' the edit form and enables the received-information controls. It then restores the grid page and
' labels three tab buttons with counts of line items, attachments and approvals for the purchase
' order in Session("RecordLockPurchaseOrderID"). Finally it rebinds the grid and re-highlights a
' remembered row. Session values set elsewhere choose the record, the language prefix for
' Application-keyed text, and whether errors are trapped.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Steps run in a fixed order: the grid page index is set before BindData, and the highlight is
    ''' applied after it, because setting SelectedIndex needs the rows to exist.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here

        '0)On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        '1)Initialize features of web page and Message field: 
        ErrorMessage.Text = ""

        ' Translation happens only on the first request for a non-English language; postbacks skip
        ' it.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' Recordset1 is reused for each ADODB query below, and each branch that fills it closes it
        ' before the next query.
        Dim Recordset1 As New ADODB.Recordset
        Dim ItemID As Object
        Dim objBiz As Object

        Status.ToolTip = "Please select the Status"

        ' The list is filled only while it is empty, so a postback that keeps its items makes no
        ' query.
        If Status.Items.Count < 1 Then
            '4)Dropdown data is retreived by calling getStatusList() in the business class:
            objBiz = CreateObject("BeldaLia.biz")
            Recordset1 = objBiz.getStatusList("PurchaseOrderLineItem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Clear()
            ' The blank first entry lets no status be chosen; the record load later overwrites
            ' this entry's text with the stored status.
            Status.Items.Add(" ")
            ' MoveFirst is called only when rows exist; on an empty result the loop is skipped and
            ' the list holds just the blank entry.
            If Recordset1.EOF = False Then Recordset1.MoveFirst()
            While Recordset1.EOF = False
                ' Null statuses are skipped, so the list can hold fewer entries than the recordset
                ' has rows.
                If IsDBNull(Recordset1.Fields("Status").Value) = False Then Status.Items.Add(Recordset1.Fields("Status").Value)
                Recordset1.MoveNext()
            End While
            Recordset1.Close()
            objBiz = Nothing
        End If

        'Populate Product Dropdown
        If ProductDropDown.Items.Count < 1 Then
            objBiz = CreateObject("BeldaLia.biz")
            ' Distinct Tier1 values from all LineItem rows feed the product dropdown; null and
            ' empty values are dropped, so the entry added first is the only blank one.
            Recordset1 = objBiz.EASelect("select Distinct Tier1 from LineItem ", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ProductDropDown.Items.Add("")
            If Recordset1.EOF = False Then Recordset1.MoveFirst()
            Do While Recordset1.EOF = False
                If (IsDBNull(Recordset1.Fields("Tier1").Value) = False) AndAlso (Recordset1.Fields("Tier1").Value <> "") Then
                    ProductDropDown.Items.Add(Recordset1.Fields("Tier1").Value)
                End If
                Recordset1.MoveNext()
            Loop
            Recordset1.Close()
            objBiz = Nothing
        End If

        'Check to see if the record is locked:
        Dim lngrecordlock As Object = Session("RecordLockPurchaseOrderID")
        ' A lock value of -1 shows a message box built from Application text and ends the load, so
        ' no record, tab counts or grid are loaded.
        If lngrecordlock = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLiaHelpDesk.com") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '5)Get the Item Detail fields from the database, using the custom-method called: EAGet().
        ItemID = Session("SelectedLineItem")
        ' The record is read only on the first request with a selected item, so on postbacks the
        ' user's edits are not replaced by database values.
        If (ItemID Is Nothing) = False And Page.IsPostBack = False Then
            objBiz = CreateObject("BeldaLia.biz")
            Recordset1 = objBiz.EAGet("LineItem", "*", "LineItemID = " & ItemID, 1, "LineItemID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ItemID > 0 Then DBID.Text = ItemID
            If IsDBNull(Recordset1.Fields("ItemNumber").Value) = False Then ItemNumber.Text = Recordset1.Fields("ItemNumber").Value
            If IsDBNull(Recordset1.Fields("PartNumber").Value) = False Then PartNumber.Text = Recordset1.Fields("PartNumber").Value
            If IsDBNull(Recordset1.Fields("QuantityRequested").Value) = False Then QuantityRequested.Text = Recordset1.Fields("QuantityRequested").Value
            If IsDBNull(Recordset1.Fields("ItemCost").Value) = False Then ItemCost.Text = Recordset1.Fields("ItemCost").Value
            If IsDBNull(Recordset1.Fields("Amount").Value) = False Then LineItemAmount.Text = Recordset1.Fields("Amount").Value
            If IsDBNull(Recordset1.Fields("DateReceived").Value) = False Then DateReceived.Text = Recordset1.Fields("DateReceived").Value
            If IsDBNull(Recordset1.Fields("ReceivedBy").Value) = False Then ReceivedBy.Text = Recordset1.Fields("ReceivedBy").Value
            If IsDBNull(Recordset1.Fields("QuantityReceived").Value) = False Then QuantityReceived.Text = Recordset1.Fields("QuantityReceived").Value
            If IsDBNull(Recordset1.Fields("ReceivedCost").Value) = False Then ReceivedCost.Text = Recordset1.Fields("ReceivedCost").Value
            If IsDBNull(Recordset1.Fields("Description").Value) = False Then Description.Text = Recordset1.Fields("Description").Value
            ' The heading joins the translated "Purchase Order", the lock value and " Line Items";
            ' for example, 42 gives "Purchase Order 42   Line Items".
            If (lngrecordlock Is Nothing) = False Then
                BindData()
                WorklogLabel.Text = Application.Item(Session("Language") & "Purchase Order") & " " & lngrecordlock & "  " & Application.Item(Session("Language") & " Line Items")
            End If
            '8)Populate Single-select Dropdowns with Data and select field selected in the record
            If Not IsDBNull(Recordset1.Fields("Status").Value) Then Status.Items(0).Text = Recordset1.Fields("Status").Value
            If DBID.Text <> "" Then AddLineItem.Text = Application.Item(Session("Language") & " Modify Line Item")
            Recordset1.Close()
            objBiz = Nothing
            ' These controls are enabled only in this branch, that is, when a selected item is
            ' loaded on the first request.
            ReceivedInformationLabel.Enabled = True
            DateReceivedLabel.Enabled = True
            DateReceived.Enabled = True
            ReceivedBy.Enabled = True
            ReceivedByLabel.Enabled = True
            QuantityReceived.Enabled = True
            QuantityReceivedLabel.Enabled = True
            ReceivedCost.Enabled = True
            ReceivedCostLabel.Enabled = True
        Else
            'no action required
        End If

        If Not (IsNothing(Session("PurchaseOrderLineitemDatagridPage"))) Then
            ' Restoring the stored page index before BindData makes the grid reopen on the page
            ' last viewed.
            DataGrid1.CurrentPageIndex = CInt(Session("PurchaseOrderLineitemDatagridPage"))
        End If

        '6)Dim a recordset to use in the following two tabs
        Dim Recordset2 As New DataSet
        Dim objBiz2 As Object

        '10)Create Worklog Tab & populate Label
        objBiz2 = CreateObject("BizClass.NET")
        ' The count of returned rows labels the tab; with no rows, the button keeps its existing
        ' text and style.
        Recordset2 = objBiz2.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset2.Tables(0).Rows.Count > 0 Then
            WorklogButton.ForeColor = Color.DarkBlue
            WorklogButton.Font.Bold = True
            ' One row gives "1" plus the translated " Line Item"; three rows give "3" plus " Line
            ' Items".
            If Recordset2.Tables(0).Rows.Count = 1 Then
                WorklogButton.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Item")
            Else
                WorklogButton.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Line Items")
            End If
        End If

        '10)Create Whiteboard Tab
        objBiz = CreateObject("BizClass.NET")
        ' Same pattern for attachments, matched on EAModuleID rather than PurchaseOrderID.
        Recordset2 = objBiz.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset2.Tables(0).Rows.Count > 0 Then
            Whiteboard.ForeColor = Color.DarkBlue
            Whiteboard.Font.Bold = True
            If Recordset2.Tables(0).Rows.Count = 1 Then
                Whiteboard.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                Whiteboard.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        Recordset2.Dispose()
        objBiz = Nothing

        '11)Populate Knowledgebase Tab & Label
        objBiz = CreateObject("BizClass.NET")
        ' Approval rows for the same purchase order label Knowledgebasebutton, using the same
        ' singular and plural rule.
        Recordset2 = objBiz.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset2.Tables(0).Rows.Count > 0 Then
            Knowledgebasebutton.ForeColor = Color.DarkBlue
            Knowledgebasebutton.Font.Bold = True
            If Recordset2.Tables(0).Rows.Count = 1 Then
                Knowledgebasebutton.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Knowledgebasebutton.Text = Recordset2.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        Recordset2.Dispose()
        objBiz = Nothing

        'Build datagrid of Line Items
        BindData()

        ' The remembered row index is reapplied after binding, and the selected row is painted
        ' gray with white text.
        If (IsNothing(Session("HighlightedLineItem")) = False) Then
            DataGrid1.SelectedIndex = Session("HighlightedLineItem")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            ' Single quotes in LoginID are doubled before the check, and RemoveLineItem is enabled
            ' only when CheckPermissions returns True for Delete on Requisition.
            If (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition") = True) Then
                RemoveLineItem.Enabled = True
            End If
        End If

        ' Default ShowMyFavorites to False the first time, so later reads of this session key find
        ' a value.
        If IsNothing(Session("ShowMyFavorites")) Then
            Session.Add("ShowMyFavorites", False)
        End If


' Any error jumps here and skips every remaining step. The handler is only armed when
' Session("Tracing") is "False"; otherwise errors are not trapped here.
ErrorHandler:
    End Sub
End Class
