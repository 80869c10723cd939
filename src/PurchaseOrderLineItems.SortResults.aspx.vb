' Code-behind for the purchase order line items page, holding the grid sort handler together with
' the page's navigation, labels and grid events. Translate fills every caption from Application
' state, keyed by the session language. SortResults and the grid handlers keep the sort column,
' sort order, column number, page index and selected or highlighted row in Session, then rebind
' the grid or redirect to this page so the next request reads them. Each sort or page change ends
' in a call to BindData.
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' Each caption is looked up in Application state under the session language, a space and the
    ''' English phrase. For a language value of "English", the search button reads the key "English
    ''' Search". A missing key yields Nothing for that control's text.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Search")
        IncidentButton.Text = Application(Session("Language") & " Purchase Order")
        WorklogButton.Text = Application(Session("Language") & " Line Items")
        Knowledgebasebutton.Text = Application(Session("Language") & " Associations")
        WorklogLabel.Text = Application(Session("Language") & " Purchase Order Line Items")
        Whiteboard.Text = Application(Session("Language") & " Attachments")
        ItemInformationLabel.Text = Application(Session("Language") & " Item Information")
        ItemNumberLabel.Text = Application(Session("Language") & " Item Number")
        PartNumberLabel.Text = Application(Session("Language") & " Part Number")
        StatusLabel.Text = Application(Session("Language") & " Status")
        QuantityRequestedLabel.Text = Application(Session("Language") & " Quantity Requested")
        ItemCostLabel.Text = Application(Session("Language") & " Item Cost")
        Label1.Text = Application(Session("Language") & " Amount")
        DescriptionLabel.Text = Application(Session("Language") & " Description")
        ReceivedInformationLabel.Text = Application(Session("Language") & " Received Information")
        DateReceivedLabel.Text = Application(Session("Language") & " Date Received")
        ReceivedByLabel.Text = Application(Session("Language") & " Received By")
        QuantityReceivedLabel.Text = Application(Session("Language") & " Quantity Received")
        ReceivedCostLabel.Text = Application(Session("Language") & " Received Cost")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ReportButton.Text = Application(Session("Language") & " Requisition Console")
        HelpLink.Text = Application(Session("Language") & " Help...")
        LinkButton2.Text = Application(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application(Session("Language") & " My Pending POs")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
        AddLineItem.Text = Application(Session("Language") & " Add Line Item(s)")
        Clear.Text = Application(Session("Language") & " Clear")
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        Button1.Text = Application(Session("Language") & " Print Purchase Order")
        ShowPOLineItems.Text = Application(Session("Language") & " Show PO Line Items")
        ShowItemCatalogue.Text = Application(Session("Language") & " Show Item Catalogue")
        AddToCatalogue.Text = Application(Session("Language") & " Add to Item Catalogue")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' When Session("Tracing") is exactly "False", On Error GoTo 0 turns the handler off, so
        ' errors propagate. Any other value sends errors to errhandler, which ends the sub
        ' quietly.
        On Error GoTo errhandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' The session is abandoned before the redirect, so the login page starts with fresh
        ' session state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
errhandler:
    End Sub


    ''' <summary>
    ''' Gets the time from a late-bound COM object created by ProgID, rather than from the web
    ''' server clock.
    ''' </summary>
    Function GetServerTime() As DateTime
        On Error GoTo errhandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Dim dtServerTime As Date

        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        dtServerTime = bizObject.GetServerTime
        bizObject = Nothing

        Return dtServerTime

' After a handled error the function returns whatever dtServerTime held, which is the default Date
' value if the COM call never assigned it.
errhandler:
        Return dtServerTime

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' The console target is read from the session, so different users can land on different
        ' console pages.
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub Knowledgebasebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebasebutton.Click
        Response.Redirect("PurchaseOrderApprovals.aspx")

    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("PurchaseOrderAttachments.aspx")

    End Sub
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click

        Response.Redirect("PurchaseOrder.aspx")

    End Sub


    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    ''' <summary>
    ''' Clicking the current sort column again flips its order between Desc and Asc. Clicking a
    ''' different column keeps the stored order and only changes the column.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        On Error GoTo errhandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' Example: the column is "Status" and the order is "Desc"; clicking Status again sets
        ' "Asc", and clicking ItemCost leaves "Desc" in place.
        If Session("PurchaseOrderLineItemsSearchSortColumn") = e.SortExpression Then
            If Session("PurchaseOrderLineItemsSearchSortOrder") = "Desc" Then
                Session.Remove("PurchaseLineItemsOrderSearchSortOrder")
                Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Asc")
            Else
                Session.Remove("PurchaseOrderLineItemsSearchSortOrder")
                Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Desc")
            End If
        End If
        ' HttpSessionState.Add overwrites an existing entry, so the remove-then-add pairs here and
        ' below leave one current value per key.
        Session.Remove("PurchaseOrderLineItemsSearchSortColumn")
        Session.Add("PurchaseOrderLineItemsSearchSortColumn", e.SortExpression)
        ' The column number is cleared first, so a sort expression matching none of the names
        ' below leaves no number stored.
        Session.Remove("PurchaseOrderLineItemsSearchSortColumnNumber")
        ' Column positions depend on whether the item catalogue is shown. With it shown,
        ' LineItemID through ItemCost map to 2 to 7, and there are no entries for
        ' QuantityRequested or Amount. Session keys are compared without regard to case, so the
        ' "Lineitems" spellings read the same entry.
        If Session("ShowItemCatalogue") = True Then
            If Session("PurchaseOrderLineItemsSearchSortColumn") = "LineItemID" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemNumber" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 3)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "PartNumber" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 4)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Status" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 5)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Description" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 6)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemCost" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 7)

        Else

            ' Without the catalogue, the eight sortable columns map to 0 to 7 in display order.
            ' For example, Amount maps to 7.
            If Session("PurchaseOrderLineItemsSearchSortColumn") = "LineItemID" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 0)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemNumber" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 1)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "PartNumber" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Status" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 3)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Description" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 4)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "QuantityRequested" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 5)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "ItemCost" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 6)
            If Session("PurchaseOrderLineitemsSearchSortColumn") = "Amount" Then Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 7)




        End If


        ' The grid is rebound only after the column, order and number are stored in Session.
        BindData()

        Exit Sub
errhandler:
    End Sub

    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged


        ' The new page index is kept in Session as well, so it survives the redirects this page
        ' makes elsewhere.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("PurchaseOrderLineItemDatagridPage")
        Session.Add("PurchaseOrderLineitemDatagridPage", DataGrid1.CurrentPageIndex)
        ' HighlightedLineItem holds a row index relative to one page, so it is dropped when the
        ' page changes rather than marking a row on the new page.
        Session.Remove("HighlightedLineItem")
        BindData()

    End Sub
    ''' <summary>
    ''' Handles row commands by their CommandName. The row's key comes from DataKeys at the clicked
    ''' item's index within the current page.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "LineItem_Click" Then
            Dim LineItemID As String = Me.DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedLineItem")
            ' The selected key and the highlighted row index are stored before redirecting to this
            ' same page, which re-renders with that line item chosen.
            Session.Add("SelectedLineItem", LineItemID)
            Session.Remove("HighlightedLineItem")
            Session.Add("HighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("PurchaseOrderLineItems.aspx")
        End If

        ' Delete_Click stores the same selection and redirects in the same way as LineItem_Click.
        ' Response.Redirect ends the response by default, so a matched command does not fall
        ' through to later checks.
        If e.CommandName = "Delete_Click" Then
            Dim LineItemID As String = Me.DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedLineItem")
            Session.Add("SelectedLineItem", LineItemID)
            Session.Remove("HighlightedLineItem")
            Session.Add("HighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("PurchaseOrderLineItems.aspx")


        End If

        If e.CommandName = "CheckBoxClicked" Then

        End If

    End Sub


End Class
