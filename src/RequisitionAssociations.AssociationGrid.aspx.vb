' Builds the association list for the requisition whose ID is held in session, and handles paging
' and row clicks on a second grid. BindData fetches the rows through a COM business object and
' copies the ADO recordset into a DataSet. It then rebuilds DataGrid1's columns, binds them, and
' sets the page and count labels. The paging handler stores Datagrid2's page index in session
' before calling BindData2 to rebind. The click handler copies the clicked row's key and the
' chosen module into the entry controls.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlClient
Imports ADODB

Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    '07/24/2012 - Begin
    ' This routine sets up the Datagrid - allowing it to become active if more than one is available
    Public Sub BindData()

        ' Error trapping is on only when tracing is off; with tracing on, errors propagate instead
        ' of jumping to ErrorHandler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'DataGrid
        Dim Col0 As BoundColumn
        Dim Col1 As ButtonColumn
        Dim Col2 As BoundColumn
        Dim Col3 As ButtonColumn

        Dim objrs As New Recordset
        Dim objdb As Object, sql As String
        Dim dbadapter As OleDb.OleDbDataAdapter
        Dim dbDataSet As DataSet
        Dim RecCount As Object, Col4 As BoundColumn, MaxRows As Object
        Dim Col5 As BoundColumn
        Dim Col6 As BoundColumn
        Dim Col7 As BoundColumn

        ' The criteria start with a condition for rows where this requisition is the primary side.
        ' A Union then adds rows where it is the associated side, so both directions appear
        ' together.
        sql = " " & "(EAModule = 'Requisition' And EAModuleID = " & Session("RecordLockRequisitionID") & ") "
        sql = sql & " Union "
        ' This select list must line up column for column (C1 to C8 plus CreateDate) with the
        ' field list passed to EAGet, or the Union fails; rows found this way are labelled
        ' Primary.
        sql = sql & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
            " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
          " from Association where ( AssociatedEAModule = " & _
          "'Requisition'" & " And AssociatedEAModuleID = " & Session("RecordLockRequisitionID") & ")"

        MaxRows = Session("MaxRows")

        ' 02/21/2011 change DB connection to a call to COM+ Biz object
        objdb = CreateObject("EasyAccess.biz")
        ' Rows where the requisition is the primary side show the other, associated module and are
        ' labelled Secondary. Results are ordered by module, then newest first.
        objrs = objdb.EAGet("Association", _
                            "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, " & _
                            "SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", sql, _
                              MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The total is read from the recordset before filling, and is shown in the count label.
        RecCount = objrs.RecordCount

        dbadapter = New OleDb.OleDbDataAdapter
        dbDataSet = New DataSet
        ' The ADO recordset is loaded into the table "Results", which is Tables(0) when binding.
        dbadapter.Fill(dbDataSet, objrs, "Results")

        'DataGrid1
        DataGrid1.Columns.Clear()

        ' Columns are rebuilt on every bind, in display order; headers are looked up in
        ' Application by language prefix plus phrase.
        Col0 = New BoundColumn
        Col0.HeaderText = Application(Session("Language") & " Association Type")
        Col0.DataField = "C2"
        DataGrid1.Columns.Add(Col0)

        Col1 = New ButtonColumn
        Col1.HeaderText = Application(Session("Language") & " Module")
        Col1.DataTextField = "C3"
        ' Clicking the module text raises the grid's item command with this name.
        Col1.CommandName = "Description_Click"
        Col1.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Col1)

        Col4 = New BoundColumn
        Col4.HeaderText = Application(Session("Language") & " ID")
        Col4.DataField = "C4"
        DataGrid1.Columns.Add(Col4)

        Col5 = New BoundColumn
        Col5.HeaderText = Application(Session("Language") & " Item Description")
        Col5.DataField = "C5"
        DataGrid1.Columns.Add(Col5)

        Col2 = New BoundColumn
        Col2.HeaderText = Application(Session("Language") & " Status")
        Col2.DataField = "C6"
        DataGrid1.Columns.Add(Col2)

        Col6 = New BoundColumn
        Col6.HeaderText = Application(Session("Language") & " ID")
        Col6.DataField = "C1"
        ' The association ID and the Primary/Secondary label are bound but not displayed.
        Col6.Visible = False
        DataGrid1.Columns.Add(Col6)

        Col3 = New ButtonColumn
        Col3.HeaderText = Application(Session("Language") & " Modify")
        Col3.DataTextField = "C7"
        Col3.CommandName = "AssociationID_Click"
        Col3.ItemStyle.ForeColor = Color.Blue
        Col3.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(Col3)

        Col7 = New BoundColumn
        Col7.HeaderText = Application(Session("Language") & " Type")
        Col7.DataField = "C8"
        Col7.Visible = False
        DataGrid1.Columns.Add(Col7)

        DataGrid1.DataSource = dbDataSet.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the stored search criteria start with "1=2", the empty result shows no message
            ' at all.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this Requisition.")
                NumFoundLabel.ForeColor = Color.Black
            End If
        Else

            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            'DataGrid is bound on load so their is data to fill
            DataGrid1.Visible = True

            ' This is the number of the first row shown, assuming five rows per page; for page
            ' index 1 it is 2*5-4=6.
            Dim intend As Integer = (DataGrid1.CurrentPageIndex + 1) * 5 - 4

            ' This is the number of the last row shown; with 5 items on that page it is 6+5-1=10,
            ' giving "Displaying 6 - 10".
            Dim intstart As Integer = intend + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & intend & " - " & intstart & _
            Application(Session("Language") & " of") & " " & RecCount & Application(Session("Language") & " Requisition Associations Found")
            NumFoundLabel.ForeColor = Color.Black
        End If

        dbadapter.Dispose()
        objdb = Nothing

ErrorHandler:
        ' Execution falls through to this label on success too, so an open recordset is closed
        ' either way; the state is tested bitwise for adStateOpen.
        If Not objrs Is Nothing AndAlso (objrs.State And ObjectStateEnum.adStateOpen) <> 0 Then
            objrs.Close()
        End If
    End Sub
    '07/24/2012 - End

    Private Sub Datagrid2_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged

        'Set the Current Page Index to that selected in the DataGrid Control
        Datagrid2.CurrentPageIndex = e.NewPageIndex

        'Set the Session to remember this new Start Page Index
        Session.Remove("RequisitionAssociationsDatagrid2PageIndex")
        ' Removing before adding replaces any earlier stored index.
        Session.Add("RequisitionAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

        'Call BindData2 to re-bind the Datagrid
        BindData2()

    End Sub

    '07/24/2012 starts here
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        Dim ModuleID As String

        ' Only the C1_Click command acts; other commands are ignored.
        If e.CommandName = "C1_Click" Then

            ' The row's DataKeys entry supplies the ID of the clicked row.
            ModuleID = Datagrid2.DataKeys(e.Item.ItemIndex)
            AssociatedEAModule.SelectedIndex = 0
            ' The first module entry is selected and relabelled with the chosen EAModule, so the
            ' selection matches the ID copied in.
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = ModuleID
        End If
    End Sub
    '07/24/2012 ends here
End Class
