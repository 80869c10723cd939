' Fills and refreshes a page for the line items of the purchase order whose ID is held in the
' session. On each load it fills the Status and product lists once, stops early when that ID is
' -1, and on first load copies a selected line item's fields into the form. It then shows
' line-item, attachment and approval counts on three buttons, binds the grid through BindData and
' restores the grid's page and highlighted row from the session. Display text comes from
' Application entries keyed by the session language followed by a phrase.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Math
Imports System.Web.HttpContext
Imports ADODB
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.mail.SmtpMail

Partial Public Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page
   
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error trap is set only when tracing is off; with tracing on, a runtime error is not
        ' caught here and goes up to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        ErrorMessage.text = ""

        ' Translation runs only on the first request for a non-English user, since postbacks keep
        ' the translated control text.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
       
        Dim rs As New ADODB.Recordset
        Dim EANotMemo As Object

        Status.ToolTip = "Please select the Status"
        ' The list is filled only while it is empty, so retained items are not added a second time
        ' on postback; the leading blank entry lets no status be chosen.
        If Status.Items().count < 1 Then
            EANotMemo = CreateObject("BeldaLia.biz")
            rs = EANotMemo.getStatusList("PurchaseOrderLineItem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Status.Items.Clear()
            Status.Items.Add(" ")
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("Status").Value) Then
                    Status.Items.Add(rs.Fields("Status").Value)
                End If
                rs.MoveNext()
            End While
            rs.Close()
            EANotMemo = Nothing
        End If

        ' Tier1 values that are null or an empty string are skipped, so the only blank choice is
        ' the one added first.
        If ProductDropDown.items.count < 1 Then

            EANotMemo = CreateObject("BeldaLia.biz")
            rs = EANotMemo.EASelect("select Distinct Tier1 from LineItem ", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ProductDropDown.Items.Add("")

            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("Tier1").Value) Then
                    If rs.Fields("Tier1").Value <> "" Then
                        ProductDropDown.Items.Add(rs.Fields("Tier1").Value)
                    End If
                End If

                rs.MoveNext()
            End While

            rs.Close()
            EANotMemo = Nothing
        End If

        Dim RecordNumber = Session("RecordLockPurchaseOrderID")

        WorklogLabel.Text = Application.Item(Session("Language") & " Line Items") & " available from " & Session("PurchaseOrderSupplier")

        ' A purchase order ID of -1 puts a client-side message box script in ErrorMessage and ends
        ' the load, so counts, grid binding and highlighting are all skipped.
        If RecordNumber = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current server license has expired. Please contact Vendor sales at 555-0100 or 555-0199, or visit our web site at http://www.vendor.example") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        Dim SelectedLineItem = Session("SelectedLineItem")

        ' The record is copied into the form only on the first request, so values the user edits
        ' are not overwritten on postback.
        If Not SelectedLineItem Is Nothing And Not Page.IsPostBack Then
            Dim EANotMemo1 As Object
            EANotMemo1 = CreateObject("BeldaLia.biz")
            rs = EANotMemo1.EAGet("LineItem", "*", "LineItemID = " & SelectedLineItem, 1, "LineItemID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An ID of zero or below leaves DBID empty, so the button below keeps its add caption.
            If SelectedLineItem > 0 Then DBID.Text = SelectedLineItem
            ' Each field is copied only when its column is not null, so a null column leaves that
            ' control's current text in place.
            If Not IsDBNull(rs.Fields("ItemNumber").value) Then ItemNumber.Text = rs.Fields("ItemNumber").value
            If Not IsDBNull(rs.Fields("PartNumber").value) Then PartNumber.Text = rs.Fields("PartNumber").value
            If Not IsDBNull(rs.Fields("QuantityRequested").value) Then QuantityRequested.Text = rs.Fields("QuantityRequested").value
            If Not IsDBNull(rs.Fields("ItemCost").value) Then ItemCost.Text = rs.Fields("ItemCost").value
            If Not IsDBNull(rs.Fields("Amount").value) Then LineItemAmount.Text = rs.Fields("Amount").value
            If Not IsDBNull(rs.Fields("DateReceived").value) Then DateReceived.Text = rs.Fields("DateReceived").value
            If Not IsDBNull(rs.Fields("ReceivedBy").value) Then ReceivedBy.Text = rs.Fields("ReceivedBy").value
            If Not IsDBNull(rs.Fields("QuantityReceived").value) Then QuantityReceived.Text = rs.Fields("QuantityReceived").value
            If Not IsDBNull(rs.Fields("ReceivedCost").value) Then ReceivedCost.Text = rs.Fields("ReceivedCost").value

            If Not IsDBNull(rs.Fields("Description").value) Then Description.Text = rs.Fields("Description").value
            ' When a purchase order ID is present the grid is bound and the label names the order,
            ' replacing the supplier text set above.
            If Not RecordNumber Is Nothing Then
                BindData()
                WorklogLabel.Text = Application.Item(Session("Language") & "Purchase Order") & " " & RecordNumber & "  " & Application.Item(Session("Language") & " Line Items")
            End If
            ' The stored status replaces the text of the leading blank entry, so it shows as the
            ' default first choice.
            If Not IsDBNull(rs.Fields("Status").value) Then Status.Items.Item(0).Text = rs.Fields("Status").value
            If DBID.Text <> "" Then
                AddLineItem.Text = Application.Item(Session("Language") & " Modify Line Item")
            End If
            rs.Close()
            EANotMemo1 = Nothing

            ' The received fields are enabled only on this path, where a selected line item is
            ' being shown.
            ReceivedInformationLabel.enabled = True
            DateReceivedLabel.enabled = True
            DateReceived.enabled = True
            ReceivedBy.enabled = True
            ReceivedByLabel.enabled = True
            QuantityReceived.enabled = True
            QuantityReceivedLabel.enabled = True
            ReceivedCost.enabled = True
            ReceivedCostLabel.enabled = True
        End If

        ' The grid page saved in the session is restored before binding, so the user stays on the
        ' same page.
        If Not IsNothing(Session("PurchaseOrderLineitemDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("PurchaseOrderLineitemDatagridPage"))
        End If
      
        Dim ds As New DataSet
        Dim Bizlogic As object
        Bizlogic = CreateObject("BizClass.NET")
        ds = Bizlogic.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The button keeps its default look when no rows come back; for example, 3 rows give the
        ' text "3 " followed by the plural phrase for the session language.
        If ds.tables(0).rows.count > 0 Then
            WorklogButton.ForeColor = Color.DarkBlue
            WorklogButton.Font.Bold = True
            If ds.tables(0).rows.count = 1 Then
                WorklogButton.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Line Item")
            Else
                WorklogButton.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Line Items")
            End If
        End If

        Bizlogic = CreateObject("BizClass.NET")
        ' Attachments for the purchase order are counted the same way, and the singular or plural
        ' count is shown on the Whiteboard control.
        ds = Bizlogic.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.tables(0).rows.count > 0 Then
            Whiteboard.ForeColor = Color.DarkBlue
            Whiteboard.Font.Bold = True
            If ds.tables(0).rows.count = 1 Then
                Whiteboard.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                Whiteboard.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        Bizlogic = Nothing
        Bizlogic = CreateObject("BizClass.NET")
        ' Approvals are counted the same way and shown on the Knowledgebasebutton control.
        ds = Bizlogic.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.tables(0).rows.count > 0 Then
            Knowledgebasebutton.ForeColor = Color.DarkBlue
            Knowledgebasebutton.Font.Bold = True
            If ds.tables(0).rows.count = 1 Then
                Knowledgebasebutton.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Knowledgebasebutton.Text = ds.tables(0).rows.count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        Bizlogic = Nothing

        ' The grid is bound on every request, which follows the earlier bind when a selected item
        ' was loaded.
        BindData()

        If Not IsNothing(Session("HighlightedLineItem")) Then
            ' The saved row index is selected and coloured gray; this uses the grid's current page
            ' after the rebind.
            DataGrid1.selectedindex = Session("HighlightedLineItem")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            ' Single quotes in the login ID are doubled before the check, and removal is enabled
            ' only when the user has Delete rights for Requisition.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition") Then
                RemoveLineItem.Enabled = True
            End If
        End If

        ' The favourites flag defaults to False the first time the page runs in a session.
        If IsNothing(Session("ShowMyFavorites")) Then
            Session.Add("ShowMyFavorites", False)

        End If

        ' The normal path jumps past the handler so that SendError runs only after an error caught
        ' by the trap.
        GoTo SkipErrorTrap
ErrorTrap:
        SendError("Biz", "History", Err.Description)
SkipErrorTrap:
    End Sub
End Class
