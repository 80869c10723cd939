' Handles the navigation, paging, sorting and row selection of a purchase order item catalogue
' page, and sets its captions to the user's language. Grid state is kept in Session keys prefixed
' "PurchaseOrderCatalogue", so it survives the redirects the handlers issue. SortResults and the
' page-change handler write that state and then call BindData to refill the grid. DataGrid1_Click
' instead stores the chosen row and redirects back to the page, and the reloaded page reads those
' keys. Most handlers trap errors only when Session("Tracing") is "False", so turning tracing on
' lets exceptions surface.
Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Each caption is looked up in Application state under the session language, a space, and the
    ''' English phrase. For example, language "French" reads the entry "French Search", so every
    ''' phrase needs an Application entry for every supported language.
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
        AddLineItem.Text = Application(Session("Language") & " Add Line Item")
        Clear.Text = Application(Session("Language") & " Clear")
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        Button1.Text = Application(Session("Language") & " Print Purchase Order")
        ShowPOLineItems.Text = Application(Session("Language") & " Show PO Line Items")
        ShowItemCatalogue.Text = Application(Session("Language") & " Show Item Catalogue")
        AddToCatalogue.Text = Application(Session("Language") & " Add to Item Catalogue")
        Label7.Text = Application(Session("Language") & " Categorization")
        Label2.Text = Application(Session("Language") & " Select Supplier")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' With tracing off, any error jumps to the empty label at the end, so the handler quietly
        ' does nothing instead of failing.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Logout and redirect to the login page.
        Session.Abandon()
        ' Session.Abandon runs first, so the login page starts without this user's session values.
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Public Function GetServerTime() As DateTime
        ' If an error is trapped, the function ends without assigning a value and returns the
        ' default DateTime.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Initialize the Web object.
        Dim objGeneral As Object = CreateObject("EasyAccess.biz")

        'Call the web object's GetServerTime function, and pass the result as this function's return value.
        GetServerTime = objGeneral.GetServerTime

        'Done with the object, get rid of it.
        objGeneral = Nothing
ErrorHandler:
    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target comes from the session, so each user returns to whichever console page their
        ' login stored.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Knowledgebasebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebasebutton.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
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

    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Clicking the column that is already sorted flips the order. Clicking a new column keeps
        ' the current order. For example, with "ItemCost" sorted "Asc", a click on "Status" keeps
        ' "Asc", and a second click on "Status" changes it to "Desc".
        If Session("PurchaseOrderCatalogueSearchSortColumn") = e.SortExpression Then
            If Session("PurchaseOrderCatalogueSearchSortOrder") = "Desc" Then
                Session.Remove("PurchaseLineItemsOrderSearchSortOrder")
                Session.Add("PurchaseOrderCatalogueSearchSortOrder", "Asc")
            Else
                Session.Remove("PurchaseOrderCatalogueSearchSortOrder")
                Session.Add("PurchaseOrderCatalogueSearchSortOrder", "Desc")
            End If
        End If
        ' The column key is replaced on every click, so the next click can be compared with the
        ' last one.
        Session.Remove("PurchaseOrderCatalogueSearchSortColumn")
        Session.Add("PurchaseOrderCatalogueSearchSortColumn", e.SortExpression)

        ' The number is removed first, so a sort expression not listed below leaves no column
        ' number at all, not a stale one.
        Session.Remove("PurchaseOrderCatalogueSearchSortColumnNumber")
        ' These lines turn the sort expression into a column position from 0 to 6. For example,
        ' "Status" stores 5.
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "LineItemID" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 0)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "CompanyName" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 1)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "Description" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 2)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "ItemNumber" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 3)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "PartNumber" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 4)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "Status" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 5)
        If Session("PurchaseOrderCatalogueSearchSortColumn") = "ItemCost" Then Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 6)

        ' BindData reads the updated sort keys to rebuild the grid.
        BindData()
ErrorHandler:
    End Sub

    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        ' Storing the page index in the session lets the grid reopen on the same page after the
        ' redirects elsewhere in this page.
        Session.Add("PurchaseOrderCatalogueItemDatagridPage", DataGrid1.CurrentPageIndex)
        ' The highlight is a row position within one page, so it would point at the wrong item
        ' once the page changes. It is cleared here.
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "LineItem_Click" Then
            ' DataKeys is indexed by the row's position on the current page, which gives the key
            ' of the clicked line item.
            Dim selectedLineItem As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedCatalogueLineItem")
            Session.Add("SelectedCatalogueLineItem", selectedLineItem)
            Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
            ' The row position is saved too, so the reloaded page can highlight that row. It is
            ' only meaningful for the page the grid is showing now.
            Session.Add("PurchaseOrderCatalogueHighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("PurchaseOrderCatalogue.aspx")
        End If
        ' A delete command stores the same selection and highlight and redirects in the same way,
        ' so the reloaded page receives the same state as for a plain selection.
        If e.CommandName = "Delete_Click" Then
            Dim selectedLineItem As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SelectedCatalogueLineItem")
            Session.Add("SelectedCatalogueLineItem", selectedLineItem)
            Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
            Session.Add("PurchaseOrderCatalogueHighlightedLineItem", e.Item.ItemIndex)
            Response.Redirect("PurchaseOrderCatalogue.aspx")
        End If
    End Sub

End Class
