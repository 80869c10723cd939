' Shows the catalogue line items for the chosen company in a paged grid, sends its buttons to
' other pages, and asks for confirmation before a line item is removed. BindData reads sort and
' page state from session, fetches rows through the late-bound EasyAccess.biz object, copies the
' ADO recordset into a DataSet, rebuilds the grid columns and fills in the page and count labels.
' ClearFields resets the entry controls and several session keys, then calls BindData again.
' RemoveLineItem_Click and No_Click switch RemoveLineItem, Yes and No between the asking and idle
' states.
Imports Biz.Common
Imports EasyAccess.File.Common
Imports EasyAccess.File.Data
Imports System.Web.Mail
Imports Biz.DataLogic
Imports System.Data.OleDb
Imports System.Drawing
Imports crystaldecisions.crystalreports.engine
Imports crystaldecisions.shared

Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

    Public Sub BindData()

        ' Error trapping is on only when Tracing holds the string "False". A trapped error jumps
        ' to ErrorHandler, which ends the method with no message. Otherwise runtime errors
        ' propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim CompanyCol As System.Web.UI.WebControls.BoundColumn
        Dim PartColumn As System.Web.UI.WebControls.BoundColumn
        Dim ItemNumberColumn As System.Web.UI.WebControls.BoundColumn
        Dim StatusColumn As System.Web.UI.WebControls.BoundColumn
        Dim LineItemColumn As System.Web.UI.WebControls.ButtonColumn
        Dim ItemCostColumn As System.Web.UI.WebControls.BoundColumn
        Dim dataAdapter As OleDbDataAdapter
        Dim dataSet As DataSet
        Dim objItem As Object
        Dim rstReq As New ADODB.Recordset
        Dim strCatalogueCriteria As String = ""
        Dim NumItemsFound As Object
        Dim intX, intY As Integer
        Dim MaxRows As Object

        ' The company filter is built only from a numeric value, and CLng means only a number goes
        ' into the query text, e.g. value "42" gives "CompanyID = 42". If there is no such value
        ' the criterion becomes "1=1", which matches every row.
        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            If IsNumeric(CompanyDropDownList.SelectedItem.Value) Then
                strCatalogueCriteria = "CompanyID = " & CLng(CompanyDropDownList.SelectedItem.Value)
            End If
        End If

        If strCatalogueCriteria = "" Then
            strCatalogueCriteria = "1=1"
        End If

        MaxRows = Session("MaxRows")

        ' The default sort is LineItemID descending with column number 0, which is the LineItemID
        ' button column added first below, so the highlight at the end of BindData lands on the
        ' sorted column.
        If IsNothing(Session("PurchaseOrderCatalogueSearchSortOrder")) Then
            Session.Add("PurchaseOrderCatalogueSearchSortOrder", "Desc")
        End If

        If IsNothing(Session("PurchaseOrderCatalogueSearchSortColumn")) Then
            Session.Add("PurchaseOrderCatalogueSearchSortColumn", "LineItemID")
        End If

        If IsNothing(Session("PurchaseOrderCatalogueSearchSortColumnNumber")) Then
            Session.Add("PurchaseOrderCatalogueSearchSortColumnNumber", 0)
        End If

        objItem = CreateObject("EasyAccess.biz")

        ' Both queries return only rows with a negative LineItemID, up to 99999 rows, ordered by
        ' the session sort, e.g. "LineItemID Desc". With a blank company the criterion is "1=1",
        ' so the added "or CompanyID = 0" does not narrow the result.
        If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            rstReq = objItem.EAGet("LineItem", _
                                    "CompanyName, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, itemcost, Left(Cast(Description as varchar(512)), 512)  as Description, Amount", _
                                    "((" & strCatalogueCriteria & " )) and LineItemID < 0", _
                                    99999, _
                                    Session("PurchaseOrderCatalogueSearchSortColumn") & " " & Session("PurchaseOrderCatalogueSearchSortOrder"), _
                                    Session("LoginType"), _
                                    Session("LoginID"), _
                                    Session.SessionID)
        Else
            rstReq = objItem.EAGet("LineItem", _
                                    "CompanyName, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, itemcost, Left(Cast(Description as varchar(512)), 512)  as Description, Amount", _
                                    "((" & strCatalogueCriteria & " ) or CompanyID = 0) and LineItemID < 0", _
                                    99999, _
                                    Session("PurchaseOrderCatalogueSearchSortColumn") & " " & Session("PurchaseOrderCatalogueSearchSortOrder"), _
                                    Session("LoginType"), _
                                    Session("LoginID"), _
                                    Session.SessionID)
        End If

        ' RecordCount is the total shown in the "of N" part of the count label, not just the rows
        ' on the current page.
        NumItemsFound = rstReq.RecordCount


        ' Up to 20 records fit on the single page assumed by the 20-rows-per-page arithmetic
        ' below, so the grid returns to page 0 and the saved page is forgotten, e.g. 20 items
        ' always show on page 1.
        If NumItemsFound < 21 Then
            DataGrid1.CurrentPageIndex = 0
            Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        End If

        dataAdapter = New OleDbDataAdapter
        dataSet = New DataSet


        ' This OleDbDataAdapter.Fill overload copies the ADO recordset into a table named
        ' "Results", which is Tables(0) when binding.
        dataAdapter.Fill(dataSet, rstReq, "Results")

        ' Columns are added in code on every bind, so clearing them first keeps repeated binds
        ' from stacking duplicate columns.
        DataGrid1.Columns.Clear()

        LineItemColumn = New System.Web.UI.WebControls.ButtonColumn

        ' Header texts are looked up in Application state under the session language followed by
        ' the English phrase, so each column heading needs a matching entry for the current
        ' language.
        LineItemColumn.HeaderText = Application(Session("Language") & " ID")
        LineItemColumn.DataTextField = "LineItemID"
        ' The LineItem_Click command name lets the grid's item command handling recognise a click
        ' on an ID link.
        LineItemColumn.CommandName = "LineItem_Click"
        LineItemColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        ' Each SortExpression equals its data column name, so it can be placed straight into the
        ' session sort string used by EAGet.
        LineItemColumn.SortExpression = "LineItemID"

        DataGrid1.Columns.Add(LineItemColumn)


        CompanyCol = New System.Web.UI.WebControls.BoundColumn
        CompanyCol.HeaderText = Application(Session("Language") & " Company")


        CompanyCol.DataField = "CompanyName"
        CompanyCol.SortExpression = "CompanyName"
        DataGrid1.Columns.Add(CompanyCol)

        Dim DescriptionCol As New System.Web.UI.WebControls.BoundColumn
        DescriptionCol.HeaderText = Application(Session("Language") & " Description")
        DescriptionCol.DataField = "Description"
        DescriptionCol.SortExpression = "Description"
        DataGrid1.Columns.Add(DescriptionCol)

        ItemNumberColumn = New System.Web.UI.WebControls.BoundColumn
        ItemNumberColumn.HeaderText = Application(Session("Language") & " Item Number")
        ItemNumberColumn.DataField = "ItemNumber"
        ItemNumberColumn.SortExpression = "ItemNumber"
        DataGrid1.Columns.Add(ItemNumberColumn)

        PartColumn = New System.Web.UI.WebControls.BoundColumn
        PartColumn.HeaderText = Application(Session("Language") & " Part Number")
        PartColumn.DataField = "PartNumber"
        PartColumn.SortExpression = "PartNumber"
        DataGrid1.Columns.Add(PartColumn)

        StatusColumn = New System.Web.UI.WebControls.BoundColumn
        StatusColumn.HeaderText = Application(Session("Language") & " Status")
        StatusColumn.DataField = "Status"
        StatusColumn.SortExpression = "Status"
        DataGrid1.Columns.Add(StatusColumn)

        ItemCostColumn = New System.Web.UI.WebControls.BoundColumn
        ItemCostColumn.HeaderText = Application(Session("Language") & " Item Cost")
        ItemCostColumn.DataField = "ItemCost"
        ItemCostColumn.SortExpression = "ItemCost"
        DataGrid1.Columns.Add(ItemCostColumn)

        DataGrid1.DataSource = dataSet.Tables(0)
        DataGrid1.DataBind()

        ' The saved page index is applied after DataBind, and the labels below read
        ' CurrentPageIndex from this point on.
        If Not IsNothing(Session("PurchaseOrderCatalogueItemDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderCatalogueItemDatagridPage")
        End If

        ' With no rows, the grid and page label are hidden. The message is left blank when the
        ' global search criterion starts with "1=2", a condition that matches nothing; otherwise
        ' the text depends on ShowItemCatalogue.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                If Session("ShowItemCatalogue") = True Then
                    NumFoundLabel.Text = Application(Session("Language") & " No Items found in Catalogue.")
                    NumFoundLabel.ForeColor = Color.White
                Else
                    NumFoundLabel.Text = Application(Session("Language") & " No Line Items for this Purchase Order.")
                    NumFoundLabel.ForeColor = Color.White
                End If

            End If
        Else
            ' CurrentPageIndex is zero-based, so 1 is added for display, e.g. index 0 of 3 pages
            ' shows "Viewing Page 1 of 3".
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' The first row number assumes 20 rows per page, e.g. page index 2 gives 3*20-19 = 41,
            ' and 20 items on that page give a last row of 41+20-1 = 60.
            intX = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            intY = intX + DataGrid1.Items.Count - 1
            If Session("ShowItemCatalogue") = True Then
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & intX & " - " & intY & " " & Application(Session("Language") & " of") & " " & NumItemsFound & " " & Application(Session("Language") & " Catalogue Items Found")
                NumFoundLabel.ForeColor = Color.White
            Else
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & intX & " - " & intY & " " & Application(Session("Language") & " of") & " " & NumItemsFound & " " & Application(Session("Language") & " Line Items Found")
                NumFoundLabel.ForeColor = Color.White
            End If
        End If

        ' These releases are skipped when an error jumps straight to ErrorHandler.
        dataAdapter.Dispose()
        objItem = Nothing

        ' The stored column number must lie from 0 to 6, because exactly seven columns are added
        ' above; any other value raises an error, which is trapped only when tracing is off.
        DataGrid1.Columns.Item(Session("PurchaseOrderCatalogueSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns.Item(Session("PurchaseOrderCatalogueSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

' Both normal completion and trapped errors reach this label, which does nothing further.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' SearchButton, WorklogButton and ReportButton each do nothing but redirect.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        Response.Redirect("PurchaseOrderSearch.aspx")

    End Sub

    Private Sub WorklogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorklogButton.Click

        Response.Redirect("LineItems.aspx")

    End Sub

    Private Sub ReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportButton.Click

        Response.Redirect("RequisitionConsole.aspx")

    End Sub

    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The flag is set to the string "True" before redirecting, because Redirect ends the
        ' current response and nothing after it runs.
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")

ErrorHandler:

    End Sub

    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' This is the same pattern as LinkButton2, but with the pending flag key.
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")

ErrorHandler:

    End Sub

    Protected Sub Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clear.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' ClearFields already rebinds with ShowItemCatalogue set to False. The redirect then
        ' reloads the page as a fresh request.
        ClearFields()

        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)

        Response.Redirect("PurchaseOrderCatalogue.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Puts the entry form back in its idle state, clearing text fields, the confirm buttons and
    ''' the selection-related session keys before rebinding the grid.
    ''' </summary>
    Protected Sub ClearFields()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ItemNumber.Text = ""
        PartNumber.Text = ""
        Description.Text = ""
        QuantityRequested.Text = ""
        ItemCost.Text = ""
        ' The first Status entry is blanked only when something is selected, which also guards the
        ' Items(0) access.
        If Not IsNothing(Status.SelectedItem) Then
            Status.Items(0).Text = ""
            Status.Items(0).Value = ""
            Status.SelectedItem.Selected = False
        End If
        LineItemAmount.Text = ""
        DateReceived.Text = ""
        ReceivedBy.Text = ""
        QuantityReceived.Text = ""
        ReceivedCost.Text = ""
        DBID.Text = ""
        ' This undoes the confirm state set by RemoveLineItem_Click, so Remove is usable again and
        ' Yes and No are not.
        AddLineItem.Text = Application(Session("Language") & " Add Line Item")
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        RemoveLineItem.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        ' Removing the saved page keeps BindData from restoring an earlier grid page after the
        ' clear.
        Session.Remove("SelectedCatalogueLineItem")
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)

        Product.Text = ""
        Version.Text = ""
        Platform.Text = ""
        Database.Text = ""
        ProductDropDown.SelectedIndex = 0
        ' Each dependent drop-down is left with a single blank entry.
        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add("")

        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")


        ' The grid is rebound after the reset, so it reflects the cleared state.
        BindData()

ErrorHandler:

    End Sub

    Protected Sub RemoveLineItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveLineItem.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn key is treated as an expired session and sends the user to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then

            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If

        ' An empty DBID means no line item is loaded. In that case a VBScript MsgBox is written
        ' into the ErrorMessage label for the browser to show, using the localized prompt and the
        ' session's MsgBoxTitle.
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' Nothing is deleted here: the button becomes an "Are you sure?" prompt and only Yes
            ' or No can be clicked next.
            RemoveLineItem.Text = Application(Session("Language") & " Are you sure?")
            RemoveLineItem.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If

ErrorHandler:

    End Sub

    Protected Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Cancelling restores the same idle button state that ClearFields sets.
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        RemoveLineItem.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

ErrorHandler:

    End Sub


End Class
