' Binds and handles the purchase order's association grids. BindData reads the Association rows
' that link to the purchase order ID held in the session, in either direction, and copies the ADO
' recordset into a DataSet. It then rebuilds DataGrid1's columns in code and sets the paging and
' count labels. Datagrid2 saves its page changes in the session before rebinding, and its C1_Click
' command copies the row's key into the entry controls.
Imports System.Data.OleDb
Imports System.Drawing
Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    Sub BindData()
        ' Errors jump to ProcError, which ends the sub without binding, only when Tracing is the
        ' string False; otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo ProcError
        Dim rs As New Recordset
        Dim SelectCommand As String
        Dim PurchaseOrderID As Long = CLng(Session("RecordLockPurchaseOrderID"))
        ' The filter matches rows that belong to this purchase order. The appended Union select
        ' adds rows where the purchase order is the associated side, and reports the other side's
        ' module, ID and primary description. Both selects must list C1 to C8 and CreateDate in
        ' the same order.
        SelectCommand = " (EAModule = 'PurchaseOrder' And EAModuleID = " & PurchaseOrderID & ") "
        SelectCommand = SelectCommand & " Union "
        SelectCommand = SelectCommand & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4,  PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate  from Association where ( AssociatedEAModule = 'PurchaseOrder' And AssociatedEAModuleID = " & PurchaseOrderID & ")"
        Dim MaxRows = Session("MaxRows")
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' C8 tags each row Secondary or Primary by the branch that produced it; rows are sorted by
        ' module, then newest first.
        rs = bizObject.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", SelectCommand, MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim MyCount2 As Object
        MyCount2 = rs.RecordCount
        Dim dscmd As New OleDbDataAdapter()
        Dim MyDataSet As New DataSet()
        ' This adapter overload copies the ADO Recordset's rows into a table named Results, which
        ' is the first table bound below.
        dscmd.Fill(MyDataSet, rs, "Results")

        ' Columns are cleared on each bind so repeated binds do not duplicate them. Their order
        ' sets the cell positions, and AssociationID at index 5 and the Primary/Secondary tag at
        ' index 7 stay hidden but bound.
        DataGrid1.Columns.Clear()

        Dim typeColumn As BoundColumn = New BoundColumn

        typeColumn.HeaderText = Application(Session("Language") & " Association Type")
        typeColumn.DataField = "C2"
        DataGrid1.Columns.Add(typeColumn)

        Dim ModuleColumn As ButtonColumn = New ButtonColumn
        ModuleColumn.HeaderText = Application(Session("Language") & " Module")

        ModuleColumn.DataTextField = "C3"
        ModuleColumn.CommandName = "Description_Click"
        ModuleColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue

        DataGrid1.Columns.Add(ModuleColumn)

        Dim IDColumn As BoundColumn = New BoundColumn

        IDColumn.HeaderText = Application(Session("Language") & " ID")
        IDColumn.DataField = "C4"
        DataGrid1.Columns.Add(IDColumn)

        Dim ItemDescriptionColumn As BoundColumn = New BoundColumn

        ItemDescriptionColumn.HeaderText = Application(Session("Language") & " Item Description")
        ItemDescriptionColumn.DataField = "C5"
        DataGrid1.Columns.Add(ItemDescriptionColumn)

        Dim StatusColumn As BoundColumn = New BoundColumn

        StatusColumn.HeaderText = Application(Session("Language") & " Status")
        StatusColumn.DataField = "C6"
        DataGrid1.Columns.Add(StatusColumn)

        Dim AssociationIDColumn As BoundColumn = New BoundColumn

        AssociationIDColumn.HeaderText = Application(Session("Language") & " ID")
        AssociationIDColumn.DataField = "C1"
        AssociationIDColumn.Visible = False
        DataGrid1.Columns.Add(AssociationIDColumn)

        Dim ModifyColumn As ButtonColumn = New ButtonColumn
        ModifyColumn.HeaderText = Application(Session("Language") & " Modify")

        ModifyColumn.DataTextField = "C7"
        ModifyColumn.CommandName = "AssociationID_Click"
        ModifyColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        ModifyColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)

        DataGrid1.Columns.Add(ModifyColumn)

        Dim EAIDTypeColumn As BoundColumn = New BoundColumn
        EAIDTypeColumn.HeaderText = Application(Session("Language") & " Type")
        EAIDTypeColumn.DataField = "C8"
        EAIDTypeColumn.Visible = False
        DataGrid1.Columns.Add(EAIDTypeColumn)

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False

            DataGrid1.Visible = False
            ' A search string that starts with 1=2 leaves the label blank instead of showing the
            ' not-found message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this PurchaseOrder.")
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " of ") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True

            DataGrid1.Visible = True
            ' Counts five rows per page: on page index 2 with 5 rows, start is 3*5-4 = 11 and end
            ' is 15. The total comes from the recordset's RecordCount.
            Dim RecordStart As Integer = (DataGrid1.CurrentPageIndex + 1) * 5 - 4
            Dim RecordEnd As Integer = RecordStart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & RecordStart & " - " & RecordEnd & " " & Application(Session("Language") & " of ") & " " & MyCount2 & " " & Application(Session("Language") & " PurchaseOrder Associations Found")
            NumFoundLabel.ForeColor = System.Drawing.Color.Black
        End If
        dscmd.Dispose()

        bizObject = Nothing
ProcError:
    End Sub

    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        ' Removing the key before adding it replaces any saved index, so the chosen page is kept
        ' in the session.
        Session.Remove("PurchaseOrderAssociationsDatagrid2PageIndex")
        Session.Add("PurchaseOrderAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

        BindData2()

    End Sub

    Sub Datagrid2_Click(ByVal Sender As Object, ByVal E As DataGridCommandEventArgs)

        If E.CommandName = "C1_Click" Then
            Dim MyDataKey As String
            MyDataKey = Datagrid2.DataKeys(E.Item.ItemIndex)

            ' Renames the first module entry to the selected EAModule text and puts the clicked
            ' row's data key in the ID box.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = MyDataKey

        End If

    End Sub

End Class
