' Partial page code for the purchase-order line items screen that localizes the page's captions,
' sends the navigation buttons to sibling pages, and keeps the grid's sorting, paging and row
' selection in session state. Sort column, sort order, column number, page index, selected line
' item and highlighted row all live in Session, so they survive the redirects and postbacks this
' page triggers. The sort and paging handlers write these values before calling BindData, and the
' row-command handler writes them before redirecting. Several handlers send errors to an empty
' PROC_ERR label only when Session("Tracing") is "False", so failures are swallowed then and
' raised otherwise.
Imports System
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.Mail

Partial Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is looked up in Application state under the session language, a space and the
    ''' English text; with Session("Language") set to "EN", the search button reads the entry "EN
    ''' Search". No other source is consulted, so every caption depends on Application entries
    ''' existing for that language.
    ''' </summary>
    Private Sub Translate()
        Me.SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.IncidentButton.Text = Application.Item(Session("Language") & " Purchase Order")
        Me.WorklogButton.Text = Application.Item(Session("Language") & " Line Items")
        Me.Knowledgebasebutton.Text = Application.Item(Session("Language") & " Associations")
        Me.WorklogLabel.Text = Application.Item(Session("Language") & " Purchase Order Line Items")
        Me.Whiteboard.Text = Application.Item(Session("Language") & " Attachments")
        Me.ItemInformationLabel.Text = Application.Item(Session("Language") & " Item Information")
        Me.ItemNumberLabel.Text = Application.Item(Session("Language") & " Item Number")
        Me.PartNumberLabel.Text = Application.Item(Session("Language") & " Part Number")
        Me.StatusLabel.Text = Application.Item(Session("Language") & " Status")
        Me.QuantityRequestedLabel.Text = Application.Item(Session("Language") & " Quantity Requested")
        Me.ItemCostLabel.Text = Application.Item(Session("Language") & " Item Cost")
        Me.Label1.Text = Application.Item(Session("Language") & " Amount")
        Me.DescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        Me.ReceivedInformationLabel.Text = Application.Item(Session("Language") & " Received Information")
        Me.DateReceivedLabel.Text = Application.Item(Session("Language") & " Date Received")
        Me.ReceivedByLabel.Text = Application.Item(Session("Language") & " Received By")
        Me.QuantityReceivedLabel.Text = Application.Item(Session("Language") & " Quantity Received")
        Me.ReceivedCostLabel.Text = Application.Item(Session("Language") & " Received Cost")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.ReportButton.Text = Application.Item(Session("Language") & " Requisition Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help...")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Purchase Orders")
        Me.LinkButton1.Text = Application.Item(Session("Language") & " My Pending POs")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.AddLineItem.Text = Application.Item(Session("Language") & " Add Line Item(s)")
        Me.Clear.Text = Application.Item(Session("Language") & " Clear")
        Me.RemoveLineItem.Text = Application.Item(Session("Language") & " Remove Line Item")
        Me.Yes.Text = Application.Item(Session("Language") & " Yes")
        Me.No.Text = Application.Item(Session("Language") & " No")
        Me.Button1.Text = Application.Item(Session("Language") & " Print Purchase Order")
        Me.ShowPOLineItems.Text = Application.Item(Session("Language") & " Show PO Line Items")
        Me.ShowItemCatalogue.Text = Application.Item(Session("Language") & " Show Item Catalogue")
        Me.AddToCatalogue.Text = Application.Item(Session("Language") & " Add to Item Catalogue")
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' With tracing off, any error jumps to PROC_ERR, which ends the sub without doing
        ' anything; with tracing on, the error propagates normally, and execution simply falls
        ' through the PROC_EXIT label.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
PROC_EXIT:
        ' The session is abandoned before the redirect, so the login page starts without any of
        ' the values this page stored in Session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
PROC_ERR:
    End Sub

    Function GetServerTime() As DateTime
        ' If the call below fails while tracing is off, control reaches PROC_ERR with no Return,
        ' so the function yields the default DateTime value instead of raising.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
PROC_EAXIT:
        Dim BizObject As Object
        Dim dt As DateTime
        ' CreateObject binds the business object late by its ProgID, so GetServerTime on it is
        ' resolved only at run time.
        BizObject = CreateObject("EasyAccess.biz")
        dt = BizObject.GetServerTime()
        BizObject = Nothing
        Return dt
PROC_ERR:
    End Function

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target comes from Session("ConsolePage"), so this button goes to whatever page the
        ' session recorded as the console.
        Response.Redirect(Session("ConsolePage"))

    End Sub

    ''' <summary>
    ''' This handler and the tab handlers below switch pages by plain redirects, passing no query
    ''' string.
    ''' </summary>
    Private Sub Knowledgebasebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebasebutton.Click
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("ServiceRequestPurchaseOrderAttachments.aspx")
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Handles a grid sort request: choosing the column already sorted flips the order between
    ''' "Asc" and "Desc", while choosing a different column keeps the stored order. It then records
    ''' the column and a column number whose value depends on whether the item catalogue is shown.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
PROC_EXIT:
        If Session("PurchaseOrderLineItemsSearchSortColumn") = e.SortExpression Then
            ' Any stored order other than "Desc", including none at all, becomes "Desc" on this
            ' toggle.
            If Session("PurchaseOrderLineItemsSearchSortOrder") = "Desc" Then
                Session.Remove("PurchaseLineItemsOrderSearchSortOrder")
                Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Asc")
            Else
                Session.Remove("PurchaseOrderLineItemsSearchSortOrder")
                Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("PurchaseOrderLineItemsSearchSortColumn")
        Session.Add("PurchaseOrderLineItemsSearchSortColumn", e.SortExpression)
        ' The old number is removed first, so a sort expression not matched below leaves no column
        ' number stored.
        Session.Remove("PurchaseOrderLineItemsSearchSortColumnNumber")
        ' In catalogue view the numbers start at 2: LineItemID maps to 2 and ItemCost to 7, and
        ' QuantityRequested and Amount get no number.
        If Session("ShowItemCatalogue") = True Then
            If Session("PurchaseOrderLineItemsSearchSortColumn") = "LineItemID" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemNumber" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 3)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "PartNumber" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 4)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Status" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 5)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Description" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 6)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemCost" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 7)
            End If
        Else
            ' In line-item view the eight columns map to 0 through 7; Status, for example, gives 3
            ' here against 5 in catalogue view.
            If Session("PurchaseOrderLineItemsSearchSortColumn") = "LineItemID" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 0)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemNumber" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 1)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "PartNumber" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Status" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 3)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Description" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 4)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "QuantityRequested" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 5)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemCost" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 6)
            End If
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Amount" Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 7)
            End If
        End If
        BindData()
        Exit Sub
PROC_ERR:

    End Sub

    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The grid's page index is set before binding so the requested page is the one rendered,
        ' and it is also kept in session.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PurchaseOrderLineItemDatagridPage")
        Session.Add("PurchaseOrderLineitemDatagridPage", DataGrid1.CurrentPageIndex)
        ' HighlightedLineItem holds a row index within the page that was showing, so it is dropped
        ' when the page changes.
        Session.Remove("HighlightedLineItem")
        BindData()

    End Sub

    ''' <summary>
    ''' Both row commands store the clicked row's data key as SelectedLineItem and its row index as
    ''' HighlightedLineItem, then redirect back to this same page, which reloads as a fresh request
    ''' carrying the selection in session.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim Temp1 As String

        If e.CommandName = "LineItem_Click" Then
            ' DataKeys is indexed by the row's position on the current page, the same index saved
            ' for highlighting.
            Temp1 = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedLineItem")
            Session.Add("SelectedLineItem", Temp1)
            Session.Remove("HighlightedLineItem")
            Session.Add("HighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        End If

        ' Delete_Click performs exactly the same steps as LineItem_Click here; nothing is deleted
        ' in this handler.
        If e.CommandName = "Delete_Click" Then
            Temp1 = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedLineItem")
            Session.Add("SelectedLineItem", Temp1)
            Session.Remove("HighlightedLineItem")
            Session.Add("HighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        End If

        ' CheckBoxClicked is recognized but has no effect in this handler.
        If e.CommandName = "CheckBoxClicked" Then
        End If
    End Sub


End Class
