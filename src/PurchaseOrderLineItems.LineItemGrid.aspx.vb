' Fills the line-item grid of a purchase order page in one of three modes picked by session flags:
' the current order's line items, a supplier's item catalogue narrowed by cascading drop-down
' filters, or the user's favourites. BindData reads the order id, sort settings, saved page index
' and mode from session state, gets an ADO recordset from an EasyAccess.biz COM object, copies it
' into a DataSet through an OleDbDataAdapter, rebuilds the grid columns for the mode and binds
' them. It then sets the paging and count labels and shades the column whose index is stored in
' session as the sort column.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic

Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds and binds DataGrid1 from scratch on each call, so the columns never carry over from
    ''' a previous bind. Nothing is bound unless Session("RecordLockPurchaseOrderID") holds an order
    ''' id.
    ''' </summary>
    Sub BindData()
        ' With tracing off, any run-time error jumps to SearchError at the end and the method
        ' simply returns, leaving the grid and labels as far as they had been set. With tracing
        ' on, no handler is installed and errors propagate to the page.
        If Session("Tracing") = "False" Then
          'No tracing - normal operation with error trapping on
          On Error GoTo SearchError
        Else
          'Tracing turned on - display all errors
        End If
        Dim rsResults As New ADODB.Recordset
        Dim rowCount
        Dim objEasyAccessResults As Object
        Dim strCriteria As String
        ' The whole body is skipped when no purchase order id is in session, so the grid keeps
        ' whatever state it already had.
        If Not Session("RecordLockPurchaseOrderID") Is Nothing Then
          ' The id is concatenated unquoted, so this clause matches a numeric PurchaseOrderID
          ' column, e.g. id 57 gives "PurchaseOrderID = 57".
          strCriteria = "PurchaseOrderID = " & Session("RecordLockPurchaseOrderID")
          Dim intMaxRows
          intMaxRows = Session("MaxRows")

          ' Sort defaults are written only when missing, so a sort chosen earlier in the session
          ' survives later rebinds. The order and column are joined with a space into the sort
          ' argument, e.g. "ItemNumber Asc".
          If IsNothing(Session("PurchaseOrderLineItemsSearchSortOrder")) Then Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Asc")
          If IsNothing(Session("PurchaseOrderLineItemsSearchSortColumn")) Then Session.Add("PurchaseOrderLineItemsSearchSortColumn", "ItemNumber")
          ' This number is an index into DataGrid1.Columns, used at the end to shade the sorted
          ' column. The default is 1 in purchase-order mode, where index 1 is the Item Number
          ' column, and 2 in catalogue mode, where the Select and Quantity template columns come
          ' first. It is set once per session and is not reset when the mode changes.
          If IsNothing(Session("PurchaseOrderLineItemsSearchSortColumnNumber")) Then
            If Session("ShowItemCatalogue") = True Then
              Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            Else
              Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 1)
            End If
          End If

          objEasyAccessResults = CreateObject("EasyAccess.biz")

          ' The tier filters cascade: each tier is added only when every tier before it has a
          ' non-blank selection. So a chosen Version is ignored while Product is blank. Single
          ' quotes are doubled before quoting, e.g. product O'Neil with version 2 gives "Tier1 =
          ' 'O''Neil' and Tier2 = '2'".
          Dim strCriteriaSQL As String  'Define a search criteria string for this purchase order and any filters that exist
          strCriteriaSQL = ""

          If Not IsNothing(ProductDropDown.SelectedItem) Then
            If Not Trim(ProductDropDown.SelectedItem.Text) = "" Then
              strCriteriaSQL = "Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "'"

              If Not IsNothing(VersionDropDown.SelectedItem) Then
                If Not Trim(VersionDropDown.SelectedItem.Text) = "" Then
                  strCriteriaSQL = strCriteriaSQL & " and Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "'"

                  If Not IsNothing(PlatformDropDown.SelectedItem) Then
                    If Not Trim(PlatformDropDown.SelectedItem.Text) = "" Then
                      strCriteriaSQL = strCriteriaSQL & " and Tier3 = '" & Replace(PlatformDropDown.SelectedItem.Text, "'", "''") & "'"

                      If Not IsNothing(DatabaseDropDown.SelectedItem) Then
                        If Not Trim(DatabaseDropDown.SelectedItem.Text) = "" Then
                          strCriteriaSQL = strCriteriaSQL & " and Tier4 = '" & Replace(DatabaseDropDown.SelectedItem.Text, "'", "''") & "'"
                        End If
                      End If
                    End If
                  End If
                End If
              End If
            End If
          End If

          ' With no filter chosen, "1=1" keeps the catalogue clause valid, because that clause
          ' always appends " and " plus this string.
          If strCriteriaSQL = "" Then
            strCriteriaSQL = "1=1"
          End If

          ' Purchase-order and catalogue mode. The favourites branch further down handles the case
          ' where ShowMyFavorites is True.
          If Session("ShowMyFavorites") = False Then  'Normal line item display for a purchase order or the purchase order catalogue

            ' Catalogue rows are those with a negative LineItemID whose CompanyName equals the
            ' order's supplier or is empty or null, narrowed by the tier filters. The order id
            ' clause is not used here. Description is cast and cut to 512 characters in every
            ' query.
            If Session("ShowItemCatalogue") = True Then
              rsResults = objEasyAccessResults.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID < 0 and (CompanyName = '" & Replace(Session("PurchaseOrderSupplier"), "'", "''") & "' or CompanyName = '' or CompanyName is Null) and " & strCriteriaSQL, 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
              ' Purchase-order mode selects only by order id, so the drop-down tier filters have
              ' no effect on this list.
              rsResults = objEasyAccessResults.EAGet("LineItem", "Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, itemcost, Left(Cast(Description as varchar(512)), 512)  as Description, Amount", strCriteria, 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' RecordCount is captured before the copy into the DataSet. It is shown later as the
            ' total in the "of N" text, whatever page is displayed.
            rowCount = rsResults.RecordCount
            Dim dsPageResults As System.Data.OleDb.OleDbDataAdapter
            Dim dsData As DataSet

            dsPageResults = New _
              System.Data.OleDb.OleDbDataAdapter

            'Fill a new dataset with the recordset
            dsData = New DataSet
            ' The OleDbDataAdapter.Fill overload that takes an ADO recordset copies its rows into
            ' a DataTable named "Results". That table is the only one in dsData and is bound below
            ' as Tables(0).
            dsPageResults.Fill(dsData, rsResults, "Results")
            ' Columns are added in code on every bind, so clearing first prevents duplicate
            ' columns on postback rebinds.
            DataGrid1.Columns.Clear()
            'Attach the appropriate columns to the datagrid to display the query results

            If Session("ShowItemCatalogue") = True Then
              'Item catalogue search results
              DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.LightSteelBlue

              ' In catalogue mode, index 0 is the Select checkbox and index 1 the Quantity
              ' textbox. These positions count toward the sort-column index shaded at the end.
              Dim CheckColumn As New TemplateColumn
              With CheckColumn
                .HeaderText = "Select"
                .ItemTemplate = New DynamicCheckBoxTemplate()
              End With
              DataGrid1.Columns.Add(CheckColumn)


              Dim qtyColumn As New TemplateColumn
              With qtyColumn
                .HeaderText = "Quantity"
                .ItemTemplate = New DynamicTextBoxTemplate()
                .ItemStyle.Width = Unit.Pixel(30)
              End With
              DataGrid1.Columns.Add(qtyColumn)


              Dim myLineItemButtonColumn As New ButtonColumn
              ' Header texts are looked up in the Application("Item") collection with a key of the
              ' session language plus a suffix. For a language of "English" the key here would be
              ' "English ID".
              myLineItemButtonColumn.HeaderText = Application("Item")(Session("Language") & " ID")
              myLineItemButtonColumn.DataTextField = "LineItemID"
              myLineItemButtonColumn.CommandName = "LineItem_Click"
              myLineItemButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
              myLineItemButtonColumn.SortExpression = "LineItemID"
              ' The LineItemID button column is kept but hidden in catalogue mode. It still
              ' occupies index 2 and still carries the LineItem_Click command name.
              myLineItemButtonColumn.Visible = False
              DataGrid1.Columns.Add(myLineItemButtonColumn)

              Dim myOrderNumberColumn As New BoundColumn
              myOrderNumberColumn.HeaderText = Application("Item")(Session("Language") & " Item Number")
              myOrderNumberColumn.DataField = "ItemNumber"
              myOrderNumberColumn.SortExpression = "ItemNumber"
              DataGrid1.Columns.Add(myOrderNumberColumn)

              Dim myNameColumn As New BoundColumn
              myNameColumn.HeaderText = Application("Item")(Session("Language") & " Part Number")
              myNameColumn.DataField = "PartNumber"
              myNameColumn.SortExpression = "PartNumber"
              DataGrid1.Columns.Add(myNameColumn)

              Dim myStatusColumn As New BoundColumn
              myStatusColumn.HeaderText = Application("Item")(Session("Language") & " Status")
              myStatusColumn.DataField = "Status"
              myStatusColumn.SortExpression = "Status"
              DataGrid1.Columns.Add(myStatusColumn)

              Dim mytermColumn As New BoundColumn
              mytermColumn.HeaderText = Application("Item")(Session("Language") & " Description")
              mytermColumn.DataField = "Description"
              mytermColumn.SortExpression = "Description"
              DataGrid1.Columns.Add(mytermColumn)

              Dim myOrderDateColumn As New BoundColumn
              myOrderDateColumn.HeaderText = Application("Item")(Session("Language") & " Item Cost")
              myOrderDateColumn.DataField = "ItemCost"
              myOrderDateColumn.SortExpression = "ItemCost"
              DataGrid1.Columns.Add(myOrderDateColumn)

              Dim myLineItemIDColumn As New BoundColumn
              myLineItemIDColumn.HeaderText = Application("Item")(Session("Language") & " ID")
              myLineItemIDColumn.DataField = "LineItemID"
              myLineItemIDColumn.SortExpression = "LineItemID"
              ' A second, hidden LineItemID column closes the catalogue layout. Its index is 8:
              ' two template columns, the hidden button column, then five bound columns.
              myLineItemIDColumn.Visible = False
              DataGrid1.Columns.Add(myLineItemIDColumn)

              ' Adding to favourites is enabled only in catalogue mode. The other two modes switch
              ' it off.
              AddToMyFavorites.Enabled = True
              WorklogLabel.Text = Application("Item")(Session("Language") & " Line Items") & " available from " & Session("PurchaseOrderSupplier")

            Else

              'Normal purchase order search results
              DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.Gainsboro

              ' Purchase-order layout: the LineItemID button column is visible at index 0 and
              ' there are no template columns. The column indexes are therefore two lower than in
              ' the catalogue layout, and this layout adds Quantity and Amount bound columns.
              Dim myLineItemButtonColumn As New ButtonColumn
              myLineItemButtonColumn.HeaderText = Application("Item")(Session("Language") & " ID")
              myLineItemButtonColumn.DataTextField = "LineItemID"
              myLineItemButtonColumn.CommandName = "LineItem_Click"
              myLineItemButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
              myLineItemButtonColumn.SortExpression = "LineItemID"
              DataGrid1.Columns.Add(myLineItemButtonColumn)

              Dim myOrderNumberColumn As New BoundColumn
              myOrderNumberColumn.HeaderText = Application("Item")(Session("Language") & " Item Number")
              myOrderNumberColumn.DataField = "ItemNumber"
              myOrderNumberColumn.SortExpression = "ItemNumber"
              DataGrid1.Columns.Add(myOrderNumberColumn)

              Dim myNameColumn As New BoundColumn
              myNameColumn.HeaderText = Application("Item")(Session("Language") & " Part Number")
              myNameColumn.DataField = "PartNumber"
              myNameColumn.SortExpression = "PartNumber"
              DataGrid1.Columns.Add(myNameColumn)

              Dim myStatusColumn As New BoundColumn
              myStatusColumn.HeaderText = Application("Item")(Session("Language") & " Status")
              myStatusColumn.DataField = "Status"
              myStatusColumn.SortExpression = "Status"
              DataGrid1.Columns.Add(myStatusColumn)

              Dim mytermColumn As New BoundColumn
              mytermColumn.HeaderText = Application("Item")(Session("Language") & " Description")
              mytermColumn.DataField = "Description"
              mytermColumn.SortExpression = "Description"
              DataGrid1.Columns.Add(mytermColumn)

              Dim myQuantityColumn As New BoundColumn
              myQuantityColumn.HeaderText = Application("Item")(Session("Language") & " Quantity")
              myQuantityColumn.DataField = "QuantityRequested"
              myQuantityColumn.SortExpression = "QuantityRequested"
              DataGrid1.Columns.Add(myQuantityColumn)

              Dim myOrderDateColumn As New BoundColumn
              myOrderDateColumn.HeaderText = Application("Item")(Session("Language") & " Item Cost")
              myOrderDateColumn.DataField = "ItemCost"
              myOrderDateColumn.SortExpression = "ItemCost"
              DataGrid1.Columns.Add(myOrderDateColumn)

              Dim TotalOrderColumn As New BoundColumn
              TotalOrderColumn.HeaderText = Application("Item")(Session("Language") & " Amount")
              TotalOrderColumn.DataField = "Amount"
              TotalOrderColumn.SortExpression = "Amount"
              DataGrid1.Columns.Add(TotalOrderColumn)

              AddToMyFavorites.Enabled = False
              WorklogLabel.Text = "Current Purchase Order Line Items from " & Session("PurchaseOrderSupplier")

            End If
            'Bind to the datagrid
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()
            ' Only the adapter is disposed. The recordset and DataSet are left to go out of scope.
            dsPageResults.Dispose()

          End If

          ' Favourites mode uses its own queries with no supplier, order or tier filter. It reads
          ' items linked through the Association table to the logged-in id.
          If Session("ShowMyFavorites") = True Then
            'Retrieve favorites linked with this account
            If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
              ' Agent and LDAP-Agent logins look up associations under EAModule 'Agent', every
              ' other login type under 'Contact'. Both use Session("AgentIDInt") as the owner id.
              rsResults = objEasyAccessResults.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID in (select AssociatedEAModuleID as LineItemID from Association where EAModule = 'Agent' and EAModuleID = " & Session("AgentIDInt") & ")", 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
              rsResults = objEasyAccessResults.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID in (select AssociatedEAModuleID as LineItemID from Association where EAModule = 'Contact' and EAModuleID = " & Session("AgentIDInt") & ")", 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            rowCount = rsResults.RecordCount
            Dim dsPageResults As System.Data.OleDb.OleDbDataAdapter
            Dim dsData As DataSet

            dsPageResults = New _
              System.Data.OleDb.OleDbDataAdapter

            'Fill a new dataset with the recordset
            dsData = New DataSet
            dsPageResults.Fill(dsData, rsResults, "Results")
            ' The favourites grid repeats the catalogue column layout, including the Select and
            ' Quantity template columns. A sort-column index therefore points to the same column
            ' in both modes.
            DataGrid1.Columns.Clear()
            'Attach the appropriate columns to the datagrid to display the query results
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.LightSteelBlue
            Dim CheckColumn As New TemplateColumn
            With CheckColumn
              .HeaderText = "Select"
              .ItemTemplate = New DynamicCheckBoxTemplate()
            End With
            DataGrid1.Columns.Add(CheckColumn)


            Dim qtyColumn As New TemplateColumn
            With qtyColumn
              .HeaderText = "Quantity"
              .ItemTemplate = New DynamicTextBoxTemplate()
              .ItemStyle.Width = Unit.Pixel(30)
            End With
            DataGrid1.Columns.Add(qtyColumn)

            Dim myLineItemButtonColumn As New ButtonColumn
            myLineItemButtonColumn.HeaderText = Application("Item")(Session("Language") & " ID")
            myLineItemButtonColumn.DataTextField = "LineItemID"
            myLineItemButtonColumn.CommandName = "LineItem_Click"
            myLineItemButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
            myLineItemButtonColumn.SortExpression = "LineItemID"
            myLineItemButtonColumn.Visible = False
            DataGrid1.Columns.Add(myLineItemButtonColumn)

            Dim myOrderNumberColumn As New BoundColumn
            myOrderNumberColumn.HeaderText = Application("Item")(Session("Language") & " Item Number")
            myOrderNumberColumn.DataField = "ItemNumber"
            myOrderNumberColumn.SortExpression = "ItemNumber"
            DataGrid1.Columns.Add(myOrderNumberColumn)

            Dim myNameColumn As New BoundColumn
            myNameColumn.HeaderText = Application("Item")(Session("Language") & " Part Number")
            myNameColumn.DataField = "PartNumber"
            myNameColumn.SortExpression = "PartNumber"
            DataGrid1.Columns.Add(myNameColumn)

            Dim myStatusColumn As New BoundColumn
            myStatusColumn.HeaderText = Application("Item")(Session("Language") & " Status")
            myStatusColumn.DataField = "Status"
            myStatusColumn.SortExpression = "Status"
            DataGrid1.Columns.Add(myStatusColumn)

            Dim mytermColumn As New BoundColumn
            mytermColumn.HeaderText = Application("Item")(Session("Language") & " Description")
            mytermColumn.DataField = "Description"
            mytermColumn.SortExpression = "Description"
            DataGrid1.Columns.Add(mytermColumn)

            Dim myOrderDateColumn As New BoundColumn
            myOrderDateColumn.HeaderText = Application("Item")(Session("Language") & " Item Cost")
            myOrderDateColumn.DataField = "ItemCost"
            myOrderDateColumn.SortExpression = "ItemCost"
            DataGrid1.Columns.Add(myOrderDateColumn)

            Dim myLineItemIDColumn As New BoundColumn
            myLineItemIDColumn.HeaderText = Application("Item")(Session("Language") & " ID")
            myLineItemIDColumn.DataField = "LineItemID"
            myLineItemIDColumn.SortExpression = "LineItemID"
            myLineItemIDColumn.Visible = False
            DataGrid1.Columns.Add(myLineItemIDColumn)

            'Bind to the datagrid
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()
            dsPageResults.Dispose()
            ' Favourites cannot be added from this view. RemoveLineItem is enabled here and is not
            ' disabled by either of the other branches of this method.
            AddToMyFavorites.Enabled = False
            RemoveLineItem.Enabled = True
            WorklogLabel.Text = Application("Item")(Session("Language") & " Line Items") & " from My Favorites"
          End If


          ' The page index saved in session is applied only after DataBind has run in the branches
          ' above.
          If Not IsNothing(Session("PurchaseOrderLineitemDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderLineitemDatagridPage")
          End If
          ' Items.Count counts the rows produced by the bind above. Zero hides the grid and page
          ' label and shows a mode-specific message.
          If DataGrid1.Items.Count = 0 Then
            'No results came back from the search
            PageLabel1.Visible = 0
            DataGrid1.Visible = 0
            ' A global search criteria starting with "1=2" matches no rows. In that case the count
            ' label is blanked rather than showing a "none found" message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
              'Disabled account was able to access this website no records will be displayed
              NumFoundLabel.Text = ""
            Else
              If Session("ShowItemCatalogue") = True Then
                'No item catalogue results found for the given criteria
                NumFoundLabel.Text = Application("Item")(Session("Language") & " No Items found in Catalogue.")
              Else
                If Session("ShowMyFavorites") = True Then
                  'No favorites found
                  NumFoundLabel.Text = Application("Item")(Session("Language") & " No favorites found.")
                Else
                  'No line items found - either no filters selected for the document or there were no line items for the document
                  NumFoundLabel.Text = Application("Item")(Session("Language") & " No Line Items for this Purchase Order.")
                End If
              End If
              NumFoundLabel.ForeColor = Color.White
            End If
          Else
            'Results found for the user requests
            PageLabel1.Text = (Application("Item")(Session("Language") & " Viewing Page") & " " _
                            & (DataGrid1.CurrentPageIndex + 1)) & " " & Application("Item")(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            Dim CurrentItemStart As Integer
            ' Row numbering assumes 20 rows per page and is not read from the grid's PageSize. For
            ' example, page index 0 starts at 1 and page index 2 starts at 41.
            CurrentItemStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim CurrentItemEnd As Integer
            ' The end figure uses the rows actually on the page. For example, a last page at index
            ' 2 holding 7 rows shows 41 - 47, followed by the total from RecordCount.
            CurrentItemEnd = CurrentItemStart + DataGrid1.Items.Count - 1
            If Session("ShowItemCatalogue") = True Then
              'Display catalogue search results for item catalogue
              NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & CurrentItemStart & " - " & CurrentItemEnd & " " & Application("Item")(Session("Language") & " of") & " " & rowCount & " " & Application("Item")(Session("Language") & " Catalogue Items Found")
              NumFoundLabel.ForeColor = Color.White
            Else
              If Session("ShowMyFavorites") = True Then
                NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & CurrentItemStart & " - " & CurrentItemEnd & " " & Application("Item")(Session("Language") & " of") & " " & rowCount & " " & Application("Item")(Session("Language") & " Favorites")
                NumFoundLabel.ForeColor = Color.White
              Else
                'Display normal search results
                NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & CurrentItemStart & " - " & CurrentItemEnd & " " & Application("Item")(Session("Language") & " of") & " " & rowCount & " " & Application("Item")(Session("Language") & " Line Items Found")
                NumFoundLabel.ForeColor = Color.White
              End If
            End If
          End If

          ' Drops this method's reference to the COM object created by CreateObject.
          objEasyAccessResults = Nothing

          'Change the style to show which column is being sorted on
          DataGrid1.Columns.Item(Session("PurchaseOrderLineItemsSearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
          DataGrid1.Columns.Item(Session("PurchaseOrderLineItemsSearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro
        End If

' Target of the error handler installed at the start. Execution also reaches it normally, and
' nothing follows it but the end of the method.
SearchError:
    End Sub

End Class
