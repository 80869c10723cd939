' Fills the purchase order line item grid in one of three modes chosen by session flags: the line
' items already on the current purchase order, a catalogue of items offered by the order's
' supplier, or the user's saved favorites. BindData reads the current order, sort settings, mode
' flags and product filter drop-downs, queries the LineItem table through a late-bound business
' object, and copies the ADO recordset into a DataSet. It then rebuilds the grid's columns for the
' mode, binds, sets the paging and result-count labels, and shades the column whose index is
' stored as the sort column number. Sort settings are seeded into Session on first use so later
' binds reuse them.
Partial Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds and rebinds DataGrid1 from scratch on every call, so it can be called again after
    ''' any change to the mode flags, sort settings, filter drop-downs or page index. Does nothing
    ''' when Session("RecordLockPurchaseOrderID") holds no purchase order.
    ''' </summary>
    Public Sub BindData()

        'Inputs:    None
        'Outputs:   None

        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

        Dim rsData As New ADODB.Recordset
        Dim bizObject As Object

        Dim sWhereClause As String
        Dim iRecordCount

        Dim CurrentPurchaseOrder

        ' The order ID is concatenated unquoted into sWhereClause below, so it has to be numeric
        ' for the query to parse.
        CurrentPurchaseOrder = Session("RecordLockPurchaseOrderID")
        If CurrentPurchaseOrder Is Nothing Then
            Exit Sub
        End If

        sWhereClause = "PurchaseOrderID = " & CurrentPurchaseOrder
        Dim MaxRows = Session("MaxRows")

        ' Sort defaults are written only when absent, so a sort chosen earlier in the session
        ' survives rebinds; column and order are joined later as, for example, "ItemNumber Asc"
        ' and passed to every query.
        If IsNothing(Session("PurchaseOrderLineItemsSearchSortOrder")) Then
            Session.Add("PurchaseOrderLineItemsSearchSortOrder", "Asc")
        End If

        If IsNothing(Session("PurchaseOrderLineItemsSearchSortColumn")) Then
            Session.Add("PurchaseOrderLineItemsSearchSortColumn", "ItemNumber")

        End If

        ' This number is an index into DataGrid1.Columns and is used only for shading at the end.
        ' In the order-items layout index 1 is the Item Number column, matching the default sort
        ' column. Catalogue mode stores 2 instead; in the catalogue and favorites layouts indexes
        ' 0 and 1 are the Select and Quantity template columns.
        If IsNothing(Session("PurchaseOrderLineItemsSearchSortColumnNumber")) Then
            If Session("ShowItemCatalogue") = True Then
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 2)
            Else
                Session.Add("PurchaseOrderLineItemsSearchSortColumnNumber", 1)
            End If

        End If

        'Create instance of Business Logic Engine object

        bizObject = CreateObject("EasyAccess.biz")

        Dim CriteriaString As String

        ' The product filter cascades: Tier1 comes from ProductDropDown, Tier2 from
        ' VersionDropDown, Tier3 from PlatformDropDown and Tier4 from DatabaseDropDown, and each
        ' tier is added only when every tier above it has non-blank text. A version picked without
        ' a product is therefore ignored. Single quotes are doubled for SQL literals, so text A'B
        ' becomes Tier1 = 'A''B'.
        CriteriaString = ""
        If Not IsNothing(ProductDropDown.SelectedItem) AndAlso Trim(ProductDropDown.SelectedItem.Text) <> "" Then
            CriteriaString = "Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "'"
            If Not IsNothing(VersionDropDown.SelectedItem) AndAlso Trim(VersionDropDown.SelectedItem.Text) <> "" Then
                CriteriaString = CriteriaString + " and Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "'"

                If Not IsNothing(PlatformDropDown.SelectedItem) AndAlso Trim(PlatformDropDown.SelectedItem.Text) <> "" Then
                    CriteriaString = CriteriaString + " and Tier3 = '" & Replace(PlatformDropDown.SelectedItem.Text, "'", "''") & "'"

                    If Not IsNothing(DatabaseDropDown.SelectedItem) AndAlso Trim(DatabaseDropDown.SelectedItem.Text) <> "" Then
                        CriteriaString = CriteriaString + " and Tier4 = '" & Replace(DatabaseDropDown.SelectedItem.Text, "'", "''") & "'"
                    End If

                End If
            End If
        End If
        ' "1=1" keeps the catalogue query valid when no tier is chosen, because CriteriaString is
        ' always appended after an "and". Only the catalogue query uses these criteria; the
        ' order-items and favorites queries ignore them.
        If CriteriaString = "" Then
            CriteriaString = "1=1"
        End If

        ' Order-items and catalogue modes share this branch, while favorites are handled by the
        ' separate block below. The flags are read independently, so with favorites on, the
        ' catalogue flag still decides which empty-result and count messages appear further down.
        If Session("ShowMyFavorites") = False Then
            If Session("ShowItemCatalogue") = True Then
                ' Catalogue rows have a negative LineItemID and belong either to the order's
                ' supplier or to no company (blank or null CompanyName). The supplier name is
                ' quote-escaped like the tier values, and the description is cut to 512 characters
                ' so it can be bound as plain text.
                rsData = bizObject.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID < 0 and (CompanyName = '" & Replace(Session("PurchaseOrderSupplier"), "'", "''") & "' or CompanyName = '' or CompanyName is Null) and " & CriteriaString, 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' Order-items mode selects only rows whose PurchaseOrderID equals the current
                ' order, without the company columns.
                rsData = bizObject.EAGet("LineItem", "Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, itemcost, Left(Cast(Description as varchar(512)), 512)  as Description, Amount", sWhereClause, 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' The recordset's RecordCount is kept as the total shown in the "of N" text of the
            ' count label.
            iRecordCount = rsData.RecordCount
            Dim SelectDataAdapter As New System.Data.OleDb.OleDbDataAdapter

            Dim dsData As New DataSet
            ' This Fill overload copies the ADO recordset into a DataTable named Results, which
            ' becomes Tables(0) for binding.
            SelectDataAdapter.Fill(dsData, rsData, "Results")

            ' Columns are built in code rather than declared, so they are cleared first; without
            ' this, each bind would append another full set of columns.
            DataGrid1.Columns.Clear()

            If Session("ShowItemCatalogue") = True Then

                DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.LightSteelBlue

                ' The Select and Quantity template columns take their controls from
                ' DynamicCheckBoxTemplate and DynamicTextBoxTemplate, giving each catalogue row a
                ' checkbox and a narrow 30-pixel quantity box.
                Dim Selectcolumn As New System.Web.UI.WebControls.TemplateColumn
                With Selectcolumn
                    .HeaderText = "Select"
                    .ItemTemplate = New DynamicCheckBoxTemplate
                End With
                DataGrid1.Columns.Add(Selectcolumn)

                Dim Quantitycolumn As New System.Web.UI.WebControls.TemplateColumn
                With Quantitycolumn
                    .HeaderText = "Quantity"
                    .ItemTemplate = New DynamicTextBoxTemplate
                    .ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)
                End With
                DataGrid1.Columns.Add(Quantitycolumn)

                ' In this layout the clickable ID column is kept but hidden, and a second hidden
                ' bound column also carries LineItemID, so each row holds its ID without showing
                ' it.
                Dim HyperLinkColumn1 As New System.Web.UI.WebControls.ButtonColumn
                With HyperLinkColumn1
                    ' Header captions are looked up in Application state under the language code
                    ' followed by the English caption; for example, language EN gives the key "EN
                    ' ID".
                    .HeaderText = Application(Session("Language") & " ID")
                    .DataTextField = "LineItemID"
                    .CommandName = "LineItem_Click"
                    .ItemStyle.ForeColor = System.Drawing.Color.Blue
                    .SortExpression = "LineItemID"
                    .Visible = False
                End With
                DataGrid1.Columns.Add(HyperLinkColumn1)

                Dim Column2 As New System.Web.UI.WebControls.BoundColumn
                With Column2
                    .HeaderText = Application(Session("Language") & " Item Number")
                    .DataField = "ItemNumber"
                    .SortExpression = "ItemNumber"
                End With
                DataGrid1.Columns.Add(Column2)

                Dim Column0 As New System.Web.UI.WebControls.BoundColumn
                With Column0
                    .HeaderText = Application(Session("Language") & " Part Number")
                    .DataField = "PartNumber"
                    .SortExpression = "PartNumber"
                End With
                DataGrid1.Columns.Add(Column0)

                Dim Column9 As New System.Web.UI.WebControls.BoundColumn
                With Column9
                    .HeaderText = Application(Session("Language") & " Status")
                    .DataField = "Status"
                    .SortExpression = "Status"
                End With
                DataGrid1.Columns.Add(Column9)

                Dim Column1 As New System.Web.UI.WebControls.BoundColumn
                With Column1
                    .HeaderText = Application(Session("Language") & " Description")
                    .DataField = "Description"
                    .SortExpression = "Description"
                End With
                DataGrid1.Columns.Add(Column1)

                Dim Column3 As New System.Web.UI.WebControls.BoundColumn
                With Column3
                    .HeaderText = Application(Session("Language") & " Item Cost")
                    .DataField = "ItemCost"
                    .SortExpression = "ItemCost"
                End With
                DataGrid1.Columns.Add(Column3)

                Dim HiddenColumn1 As New System.Web.UI.WebControls.BoundColumn
                With HiddenColumn1
                    .HeaderText = Application(Session("Language") & " ID")
                    .DataField = "LineItemID"
                    .SortExpression = "LineItemID"
                    .Visible = False
                End With
                DataGrid1.Columns.Add(HiddenColumn1)
                ' Adding to favorites is offered only from the catalogue layout; the order-items
                ' and favorites layouts disable it.
                AddToMyFavorites.Enabled = True
                ' The label names the same Session("PurchaseOrderSupplier") value that filtered
                ' the catalogue query.
                WorklogLabel.Text = Application(Session("Language") & " Line Items") & " available from " & Session("PurchaseOrderSupplier")
            Else
                DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
                ' In order-items mode the ID column is visible, and clicking it raises the grid's
                ' ItemCommand with command name LineItem_Click. This layout has no Select or
                ' Quantity inputs and shows the stored QuantityRequested and Amount instead.
                Dim HyperLinkColumn1 As New System.Web.UI.WebControls.ButtonColumn
                With HyperLinkColumn1
                    .HeaderText = Application(Session("Language") & " ID")
                    .DataTextField = "LineItemID"
                    .CommandName = "LineItem_Click"
                    .ItemStyle.ForeColor = System.Drawing.Color.Blue
                    .SortExpression = "LineItemID"
                End With
                DataGrid1.Columns.Add(HyperLinkColumn1)
                Dim Column4 As New System.Web.UI.WebControls.BoundColumn
                With Column4
                    .HeaderText = Application(Session("Language") & " Item Number")
                    .DataField = "ItemNumber"
                    .SortExpression = "ItemNumber"
                End With
                DataGrid1.Columns.Add(Column4)

                Dim Column5 As New System.Web.UI.WebControls.BoundColumn
                With Column5
                    .HeaderText = Application(Session("Language") & " Part Number")
                    .DataField = "PartNumber"
                    .SortExpression = "PartNumber"
                End With
                DataGrid1.Columns.Add(Column5)

                Dim Column8 As New System.Web.UI.WebControls.BoundColumn
                With Column8
                    .HeaderText = Application(Session("Language") & " Status")
                    .DataField = "Status"
                    .SortExpression = "Status"
                End With
                DataGrid1.Columns.Add(Column8)

                Dim Column7 As New System.Web.UI.WebControls.BoundColumn
                With Column7
                    .HeaderText = Application(Session("Language") & " Description")
                    .DataField = "Description"
                    .SortExpression = "Description"
                End With
                DataGrid1.Columns.Add(Column7)

                Dim Column6 As New System.Web.UI.WebControls.BoundColumn
                With Column6
                    .HeaderText = Application(Session("Language") & " Quantity")
                    .DataField = "QuantityRequested"
                    .SortExpression = "QuantityRequested"
                End With
                DataGrid1.Columns.Add(Column6)

                Dim Column10 As New System.Web.UI.WebControls.BoundColumn
                With Column10
                    .HeaderText = Application(Session("Language") & " Item Cost")
                    .DataField = "ItemCost"
                    .SortExpression = "ItemCost"
                End With
                DataGrid1.Columns.Add(Column10)

                Dim Column11 As New System.Web.UI.WebControls.BoundColumn
                With Column11
                    .HeaderText = Application(Session("Language") & " Amount")
                    .DataField = "Amount"
                    .SortExpression = "Amount"
                End With
                DataGrid1.Columns.Add(Column11)
                AddToMyFavorites.Enabled = False
                WorklogLabel.Text = "Current Purchase Order Line Items from " & Session("PurchaseOrderSupplier")
            End If

            ' The grid binds to the Results table filled above; the disposed adapter is not needed
            ' after Fill.
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()

            SelectDataAdapter.Dispose()
        End If

        If Session("ShowMyFavorites") = True Then


            ' Favorites are LineItem rows linked to the user through the Association table. Agent
            ' and LDAP-Agent logins match on EAModule 'Agent', and every other login type matches
            ' on 'Contact'. Both use Session("AgentIDInt") as EAModuleID, concatenated unquoted,
            ' so it must be numeric.
            If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
                rsData = bizObject.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID in (select AssociatedEAModuleID as LineItemID from Association where EAModule = 'Agent' and EAModuleID = " & Session("AgentIDInt") & ")", 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rsData = bizObject.EAGet("LineItem", "CompanyName, CompanyID, Status, LineItemID, ItemNumber, PartNumber, QuantityRequested, ItemCost, Left(Cast(Description as varchar(512)), 512) as Description, Amount", "LineItemID in (select AssociatedEAModuleID as LineItemID from Association where EAModule = 'Contact' and EAModuleID = " & Session("AgentIDInt") & ")", 99999, Session("PurchaseOrderLineItemsSearchSortColumn") & " " & Session("PurchaseOrderLineItemsSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            iRecordCount = rsData.RecordCount
            Dim SelectDataAdapter As New System.Data.OleDb.OleDbDataAdapter

            Dim dsData As New DataSet
            SelectDataAdapter.Fill(dsData, rsData, "Results")

            DataGrid1.Columns.Clear()

            ' Favorites reuse the catalogue column layout, so rows can be ticked with quantities,
            ' but here AddToMyFavorites is disabled and RemoveLineItem is enabled.
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.LightSteelBlue

            Dim Selectcolumn As New System.Web.UI.WebControls.TemplateColumn
            With Selectcolumn
                .HeaderText = "Select"
                .ItemTemplate = New DynamicCheckBoxTemplate
            End With
            DataGrid1.Columns.Add(Selectcolumn)

            Dim Quantitycolumn As New System.Web.UI.WebControls.TemplateColumn
            With Quantitycolumn
                .HeaderText = "Quantity"
                .ItemTemplate = New DynamicTextBoxTemplate
                .ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)
            End With
            DataGrid1.Columns.Add(Quantitycolumn)

            Dim HyperLinkColumn1 As New System.Web.UI.WebControls.ButtonColumn
            With HyperLinkColumn1
                .HeaderText = Application(Session("Language") & " ID")
                .DataTextField = "LineItemID"
                .CommandName = "LineItem_Click"
                .ItemStyle.ForeColor = System.Drawing.Color.Blue
                .SortExpression = "LineItemID"
                .Visible = False
            End With
            DataGrid1.Columns.Add(HyperLinkColumn1)

            Dim Column2 As New System.Web.UI.WebControls.BoundColumn
            With Column2
                .HeaderText = Application(Session("Language") & " Item Number")
                .DataField = "ItemNumber"
                .SortExpression = "ItemNumber"
            End With
            DataGrid1.Columns.Add(Column2)

            Dim Column0 As New System.Web.UI.WebControls.BoundColumn
            With Column0
                .HeaderText = Application(Session("Language") & " Part Number")
                .DataField = "PartNumber"
                .SortExpression = "PartNumber"
            End With
            DataGrid1.Columns.Add(Column0)

            Dim Column9 As New System.Web.UI.WebControls.BoundColumn
            With Column9
                .HeaderText = Application(Session("Language") & " Status")
                .DataField = "Status"
                .SortExpression = "Status"
            End With
            DataGrid1.Columns.Add(Column9)

            Dim Column1 As New System.Web.UI.WebControls.BoundColumn
            With Column1
                .HeaderText = Application(Session("Language") & " Description")
                .DataField = "Description"
                .SortExpression = "Description"
            End With
            DataGrid1.Columns.Add(Column1)

            Dim Column3 As New System.Web.UI.WebControls.BoundColumn
            With Column3
                .HeaderText = Application(Session("Language") & " Item Cost")
                .DataField = "ItemCost"
                .SortExpression = "ItemCost"
            End With
            DataGrid1.Columns.Add(Column3)

            Dim HiddenColumn1 As New System.Web.UI.WebControls.BoundColumn
            With HiddenColumn1
                .HeaderText = Application(Session("Language") & " ID")
                .DataField = "LineItemID"
                .SortExpression = "LineItemID"
                .Visible = False
            End With
            DataGrid1.Columns.Add(HiddenColumn1)
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()

            SelectDataAdapter.Dispose()
            AddToMyFavorites.Enabled = False
            ' RemoveLineItem is enabled here and is not disabled anywhere in this method, so in
            ' the other modes it keeps whatever state it already had.
            RemoveLineItem.Enabled = True
            WorklogLabel.Text = Application(Session("Language") & " Line Items") & " from My Favorites"
        End If

        ' The page index saved in Session is applied to the grid here; the page label and record
        ' range below read CurrentPageIndex.
        If Not IsNothing(Session("PurchaseOrderLineitemDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("PurchaseOrderLineitemDatagridPage")
        End If

        ' Empty results hide the grid and page label and show a message for the mode. A global
        ' search criteria string beginning with "1=2" blanks the message entirely. The catalogue
        ' check comes before the favorites check, so with both flags set the catalogue message is
        ' shown.
        If DataGrid1.Items.Count() = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            ElseIf Session("ShowItemCatalogue") = True Then
                NumFoundLabel.Text = Application(Session("Language") & " No Items found in Catalogue.")
                NumFoundLabel.ForeColor = System.Drawing.Color.White

            Else
                If Session("ShowMyFavorites") = True Then
                    NumFoundLabel.Text = Application(Session("Language") & " No favorites found.")
                Else
                    NumFoundLabel.Text = Application(Session("Language") & " No Line Items for this Purchase Order.")
                End If
                NumFoundLabel.ForeColor = System.Drawing.Color.White

            End If
        Else
            ' Pages are shown one-based: CurrentPageIndex 0 with PageCount 3 reads "Viewing Page 1
            ' of 3" in the configured language.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            Dim startRec As Integer
            Dim endRec As Integer
            ' The record range assumes 20 rows per page. For page index 2 with 20 rows shown,
            ' startRec = 3*20-19 = 41 and endRec = 41+20-1 = 60; a last page holding 7 rows gives
            ' 41 - 47.
            startRec = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            endRec = startRec + DataGrid1.Items.Count() - 1

            ' The count label uses the same order of checks as the empty-result messages,
            ' catalogue first and then favorites, with the order-items wording as the fallback.
            If Session("ShowItemCatalogue") = True Then
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & startRec & " - " & endRec & " " & Application(Session("Language") & " of") & " " & iRecordCount & " " & Application(Session("Language") & " Catalogue Items Found")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            ElseIf Session("ShowMyFavorites") = True Then
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & startRec & " - " & endRec & " " & Application(Session("Language") & " of") & " " & iRecordCount & " " & Application(Session("Language") & " Favorites")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            Else
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & startRec & " - " & endRec & " " & Application(Session("Language") & " of") & " " & iRecordCount & " " & Application(Session("Language") & " Line Items Found")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

        End If
        ' Releases the reference to the late-bound business object once all queries are done.
        bizObject = Nothing

        ' Shades the header and cells of the column at the stored sort index. The index must fall
        ' within the columns just built, or an error is raised here, which EH absorbs only when
        ' tracing is off.
        DataGrid1.Columns(Session("PurchaseOrderLineItemsSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session("PurchaseOrderLineItemsSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

        ' Ends the normal path so it does not run into the error label.
        Exit Sub
' Target of On Error GoTo EH. With no statements after it, a trapped error simply ends the sub.
EH:

    End Sub

End Class
