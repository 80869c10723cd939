' Lists the associations linked to the component in Session("RecordLockComponentID") in a DataGrid
' whose columns are built at run time, and sends grid clicks either to editing an association or
' to the linked module's page. BindData queries the Association table through the EasyAccess.biz
' COM object and binds the result. DataGrid1_Click reads cells by position, so its cell indexes
' depend on the column order BindData creates. State passes between requests through Session keys
' such as page indexes, record-lock IDs and the highlighted row, and these are written before each
' Response.Redirect. Datagrid2 paging and clicks fill the association entry fields.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class ComponentAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region


    ''' <summary>
    ''' Handles the grid's command events by CommandName. Each branch that redirects writes its
    ''' Session values first, because Response.Redirect ends the current request and nothing after
    ''' it runs.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim key As String

        ' Modify column: cell 5 is the hidden AssociationID (C1) and cell 7 is the hidden C8
        ' value, 'Primary' or 'Secondary'. The current page index is kept so the grid can return
        ' to the same page.
        If e.CommandName = "AssociationID_Click" Then
            key = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            Session.Remove("ComponentAssociationsPageIndex")
            Session.Add("ComponentAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockComponentAssociationID")
            Session.Add("RecordLockComponentAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedComponentAssociationID")
            Session.Add("HighlightedComponentAssociationID", e.Item.ItemIndex)
            Session.Remove("ComponentAssociationOrder")
            Session.Add("ComponentAssociationOrder", e.Item.Cells(7).Text)

            Response.Redirect("ComponentAssociations.aspx")
        End If

        ' Fills the association entry fields from the clicked row, taking the key from Datagrid2's
        ' DataKeys with this event's row index. It then highlights that row gray with white text,
        ' stores its index and rebinds through BindData2.
        If e.CommandName = "C1_Click" Then
            key = Datagrid2.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("ComponentAssociationsDatagrid2PageIndex")
            Session.Add("ComponentAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text + " " + e.Item.Cells(1).Text
            EAModuleID.Text = key

            AssociatedID.Text = Session("CurrentComponentAssociation")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White

            ' Without a stored summary, the primary description falls back to the localized
            ' "Component" label followed by the current association value.
            If Not IsNothing(Session("ComponentSummary")) Then
                PrimaryDescription.Text = Session("ComponentSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session("Language") & " Component") & " " & Session("CurrentComponentAssociation")
            End If

            Session.Remove("ComponentHighlightedModuleAssociationID")
            Session.Add("ComponentHighlightedModuleAssociationID", e.Item.ItemIndex)

            BindData2()
        End If

        If e.CommandName = "Description_Click" Then
            Dim id As String
            Dim module_name As String

            ' id is compared against module names below and also forms the redirect page name.
            ' Cell 2 is the bound C4 column, the linked record's EAModuleID.
            id = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            module_name = e.Item.Cells(2).Text

            ' Each matching name clears that module's dirty data through a new bizClass. An id
            ' that matches none of these names skips clearing but still gets its Session keys and
            ' the redirect.
            If id = "Incident" Then
                Dim myObj As New bizClass
                myObj.ClearIncidentDirtyData()
                myObj = Nothing
            End If

            If id = "Problem" Then
                Dim myObj As New bizClass
                myObj.ClearProblemDirtyData()
                myObj = Nothing
            End If

            If id = "KnownError" Then
                Dim myObj As New bizClass
                myObj.ClearKnownErrorDirtyData()
                myObj = Nothing
            End If

            If id = "Change" Then
                Dim myObj As New bizClass
                myObj.ClearChangeDirtyData()
                myObj = Nothing
            End If

            If id = "Task" Then
                Dim myObj As New bizClass
                myObj.ClearTaskDirtyData()
                myObj = Nothing
            End If

            If id = "Asset" Then
                Dim myObj As New bizClass
                myObj.ClearAssetDirtyData()
                myObj = Nothing
            End If

            If id = "Component" Then
                Dim myObj As New bizClass
                myObj.ClearComponentDirtyData()
                myObj = Nothing
            End If

            If id = "Software" Then
                Dim myObj As New bizClass
                myObj.ClearSoftwareDirtyData()
                myObj = Nothing
            End If

            If id = "Requisition" Then
                Dim myObj As New bizClass
                myObj.ClearRequisitionDirtyData()
                myObj = Nothing
            End If

            If id = "PurchaseOrder" Then
                Dim myObj As New bizClass
                myObj.ClearPurchaseOrderDirtyData()
                myObj = Nothing
            End If

            If id = "Project" Then
                Dim myObj As New bizClass
                myObj.ClearProjectDirtyData()
                myObj = Nothing
            End If

            ' Keys are built from id. For example, id "Problem" sets
            ' "RecordLockProblemIDTryAndGetLock" and "RecordLockProblemID" to the cell 2 text,
            ' then redirects to "Problem.aspx".
            Session.Remove("ComponentAssociationsPageIndex")
            Session.Remove("RecordLock" & id & "IDTryAndGetLock")
            Session.Add("RecordLock" & id & "IDTryAndGetLock", module_name)

            Session.Remove("RecordLock" & id & "ID")
            Session.Add("RecordLock" & id & "ID", module_name)

            Response.Redirect(id & ".aspx")
        End If

    End Sub

    ''' <summary>
    ''' Queries associations on both sides of the current component, rebuilds DataGrid1's columns,
    ''' binds the rows and sets the paging and count labels.
    ''' </summary>
    Public Sub BindData()

        ' Errors are caught only when Tracing is "False". They jump to Err_Renamed and then to the
        ' cleanup at ExitHere; otherwise they propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If


        Dim results As New ADODB.Recordset
        Dim obj As Object
        Dim numrows As Object
        Dim sSQL As String = ""
        Dim strEAModuleIDClause As String
        Dim maxrows As Object


        ' With no locked component the clause compares EAModuleID to '', so only rows with an
        ' empty ID can match.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            strEAModuleIDClause = " (EAModule = 'Component' And EAModuleID = " & QuoteSqlText(Session("RecordLockComponentID")) & ") "
        Else
            strEAModuleIDClause = " (EAModule = 'Component' And EAModuleID = '') "
        End If

        ' sSQL begins with a condition and continues with UNION SELECT, so EAGet receives it as
        ' the condition of the query it builds. The second SELECT must list the same nine columns,
        ' in the same order, as the field list passed at 183.
        sSQL &= strEAModuleIDClause & " Union "

        If Not IsNothing(Session("RecordLockComponentID")) Then
            ' This half takes rows where the component is the associated side, shows their primary
            ' side and tags them 'Primary'. The first half, where the component is EAModule, shows
            ' the associated side tagged 'Secondary'.
            sSQL &= "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
                    " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
                    " from Association where ( AssociatedEAModule = 'Component' And AssociatedEAModuleID = " & QuoteSqlText(Session("RecordLockComponentID")) & ")"
        Else
            sSQL &= "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
                    " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
                    " from Association where ( AssociatedEAModule = 'Component' And AssociatedEAModuleID = '')"
        End If

        maxrows = Session("MaxRows")

        obj = CreateObject("EasyAccess.biz")

        ' Passes the table, the secondary-side field list, the condition, the row limit, the sort
        ' (module, then newest first) and the login and session identity.
        results = obj.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, " & _
                            "SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", _
                            sSQL, maxrows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        numrows = results.RecordCount

        Dim adapter As New OleDbDataAdapter
        Dim dSet As New DataSet

        ' Copies the ADO recordset into a DataTable named "Results" so the grid can bind to it.
        adapter.Fill(dSet, results, "Results")

        Dim bc As BoundColumn
        Dim bc1 As ButtonColumn
        Dim bc2 As BoundColumn
        Dim bc3 As ButtonColumn
        Dim bc4 As BoundColumn
        Dim bc5 As BoundColumn
        Dim bc8 As BoundColumn
        Dim bc9 As BoundColumn

        ' Columns are cleared and rebuilt on every bind. Their order fixes the cell indexes
        ' DataGrid1_Click reads: 2 is C4, 5 is C1 and 7 is C8.
        DataGrid1.Columns.Clear()

        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " Association Type")
        bc.DataField = "C2"
        DataGrid1.Columns.Add(bc)

        bc1 = New ButtonColumn
        bc1.HeaderText = Application.Item(Session("Language") & " Module")
        bc1.DataTextField = "C3"
        bc1.CommandName = "Description_Click"
        bc1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(bc1)

        bc2 = New BoundColumn
        bc2.HeaderText = Application.Item(Session("Language") & " ID")
        bc2.DataField = "C4"
        DataGrid1.Columns.Add(bc2)

        bc8 = New BoundColumn
        bc8.HeaderText = Application.Item(Session("Language") & " Item Description")
        bc8.DataField = "C5"
        DataGrid1.Columns.Add(bc8)

        bc4 = New BoundColumn
        bc4.HeaderText = Application.Item(Session("Language") & " Status")
        bc4.DataField = "C6"
        DataGrid1.Columns.Add(bc4)

        bc5 = New BoundColumn
        bc5.HeaderText = Application.Item(Session("Language") & " ID")
        bc5.DataField = "C1"
        ' Although hidden, the column is still rendered into the item's cells, so
        ' e.Item.Cells(5).Text can be read on a click.
        bc5.Visible = False
        DataGrid1.Columns.Add(bc5)

        bc3 = New ButtonColumn
        bc3.HeaderText = Application.Item(Session("Language") & " Modify")
        bc3.DataTextField = "C7"
        bc3.CommandName = "AssociationID_Click"
        bc3.ItemStyle.ForeColor = System.Drawing.Color.Blue
        bc3.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(bc3)

        bc9 = New BoundColumn
        bc9.HeaderText = Application.Item(Session("Language") & " Type")
        bc9.DataField = "C8"
        bc9.Visible = False
        DataGrid1.Columns.Add(bc9)

        DataGrid1.DataSource = dSet.Tables(0)
        DataGrid1.DataBind()


        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' Search criteria starting with "1=2" leave the label blank instead of reporting no
            ' results.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else

            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim rowstart As Integer
            Dim rowfinish As Integer
            ' Assumes five rows per page. For example, page index 2 gives rowstart 11, and with 3
            ' rows on that page rowfinish is 13.
            rowstart = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            rowfinish = rowstart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & rowstart & "-" & rowfinish & " " & Application.Item(Session("Language") & " Of") & " " & numrows
            NumFoundLabel.ForeColor = Color.White
        End If

ExitHere:
        ' Reached on both the normal path and the error path. The recordset is closed only if it
        ' is still open.
        If Not results Is Nothing AndAlso results.State <> ADODB.ObjectStateEnum.adStateClosed Then
            results.Close()
        End If
        If Not adapter Is Nothing Then
            adapter.Dispose()
        End If
        obj = Nothing
        Exit Sub
Err_Renamed:
        GoTo ExitHere
    End Sub


    ''' <summary>
    ''' Wraps the value in single quotes and doubles embedded quotes, so it's becomes 'it''s'. Both
    ''' callers check the value for Nothing first.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As Object) As String
        Return "'" & CStr(value).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Keeps the new page index in Session so it survives later requests, then rebinds Datagrid2.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ComponentAssociationsDatagrid2PageIndex")
        Session.Add("ComponentAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()
    End Sub

    ''' <summary>
    ''' Sets only the module and ID entry fields from the clicked row, without the highlighting,
    ''' description or rebind done by the same command in DataGrid1_Click.
    ''' </summary>
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim key As String

        If e.CommandName = "C1_Click" Then

            key = Datagrid2.DataKeys.Item(e.Item.ItemIndex)

            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = key

        End If
    End Sub


End Class
