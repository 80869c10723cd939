' Fills the association grid for the SLA whose ID is held in session, and handles paging and row
' commands on a second grid. BindData queries associations in both directions through a COM
' business object and copies the ADO recordset into a DataSet. It then rebuilds DataGrid1's
' columns in code, binds them, and sets the page and count labels. Datagrid2_Paged saves the new
' page index in session and then calls BindData2. Datagrid2_Click copies the clicked row's key
' into the edit fields.
Imports System.Web.UI.WebControls

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

    Public Sub BindData()

        ' When tracing is on, errors are not trapped and reach the caller. Otherwise they jump to
        ' ErrorHandler, which logs the error and shows a message in place of the grid.
        If Session("Tracing") = "False" Then
            ' The test is a string comparison with "False", so any other value, including an unset
            ' key, leaves errors untrapped for the whole procedure.
            On Error GoTo ErrorHandler 'EventLogging is turned off
        End If

        Dim AssociationIDField As BoundColumn
        Dim AssociationIDCommand As ButtonColumn
        Dim ID As BoundColumn
        Dim EAModuleCommand As ButtonColumn
        Dim StatusField As BoundColumn

        Dim rs As ADODB.Recordset = New ADODB.Recordset()
        Dim strSQL As String
        Dim myDataAdapter As OleDb.OleDbDataAdapter
        Dim myDataSet As DataSet
        Dim NumberOfRecords As Object
        Dim StartRecord As Integer
        Dim EndRecord As Integer
        Dim TypeField As BoundColumn
        Dim obj As Object
        Dim MaxRows As Object
        Dim DescriptionField As BoundColumn
        Dim SLAID As Long

        ' SLAID is concatenated directly into the SQL text below, so it is converted to Long first
        ' and becomes digits in the query.
        SLAID = CLng(Session("RecordLockSLAID"))

        ' This text goes to EAGet as the where argument. The first part matches rows where the SLA
        ' is the owning module. After Union, a full Select matches rows where the SLA is the
        ' associated module and reads the other side's type and description. C8 records which side
        ' matched.
        strSQL = " (EAModule = 'SLA' And EAModuleID = " & SLAID & ") "
        strSQL = strSQL & " Union "
        strSQL = strSQL & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4,  PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate  from Association where ( AssociatedEAModule = 'SLA' And AssociatedEAModuleID = " & SLAID & ")"


        MaxRows = Session("MaxRows")

        '*** Create the data adapter with the selected query ***
        obj = CreateObject("EasyAccess.biz")
        ' The column list must give the same aliases in the same order as the unioned Select, or
        ' the Union fails. Rows are ordered by module (C3) and then newest CreateDate first.
        rs = obj.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", strSQL, MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Taken from the recordset before the fill and shown later as the total in the "Displaying
        ' x-y of N" label.
        NumberOfRecords = rs.RecordCount

        myDataAdapter = New OleDb.OleDbDataAdapter
        myDataSet = New DataSet

        '*** Fill the data adapter ***
        myDataAdapter.Fill(myDataSet, rs, "Results")

        ' ******* Set the datagrid *******
        DataGrid1.Columns.Clear()

        ' Columns are cleared and rebuilt on every bind, so their order here fixes the order of
        ' cells in each grid row.
        TypeField = New System.Web.UI.WebControls.BoundColumn
        'DE756
        TypeField.HeaderText = Application(Session("Language") & " Association Type")
        TypeField.DataField = "C2"
        DataGrid1.Columns.Add(TypeField)

        EAModuleCommand = New System.Web.UI.WebControls.ButtonColumn
        EAModuleCommand.HeaderText = Application(Session("Language") & " Module")
        EAModuleCommand.DataTextField = "C3"
        ' The ButtonColumn raises the grid's item command with this name when the module text is
        ' clicked.
        EAModuleCommand.CommandName = "Description_Click"
        EAModuleCommand.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(EAModuleCommand)

        ID = New System.Web.UI.WebControls.BoundColumn
        ID.HeaderText = Application(Session("Language") & " ID")
        ID.DataField = "C4"
        DataGrid1.Columns.Add(ID)

        DescriptionField = New System.Web.UI.WebControls.BoundColumn
        DescriptionField.HeaderText = Application(Session("Language") & " Item Description")
        DescriptionField.DataField = "C5"
        DataGrid1.Columns.Add(DescriptionField)

        StatusField = New System.Web.UI.WebControls.BoundColumn
        StatusField.HeaderText = Application(Session("Language") & " Status")
        StatusField.DataField = "C6"
        DataGrid1.Columns.Add(StatusField)

        'SQL column added to select statement - not to be displayed on datagrid
        AssociationIDField = New System.Web.UI.WebControls.BoundColumn
        AssociationIDField.HeaderText = Application(Session("Language") & " ID")
        AssociationIDField.DataField = "C1"
        ' The column is hidden but still bound, so the row keeps its C1 value for command
        ' handling.
        AssociationIDField.Visible = False
        DataGrid1.Columns.Add(AssociationIDField)

        AssociationIDCommand = New System.Web.UI.WebControls.ButtonColumn
        'DE756
        AssociationIDCommand.HeaderText = Application(Session("Language") & " Modify")
        AssociationIDCommand.DataTextField = "C7"
        ' Clicking "Modify" raises this command name, and the row's hidden C1 identifies the
        ' association.
        AssociationIDCommand.CommandName = "AssociationID_Click"
        AssociationIDCommand.ItemStyle.ForeColor = System.Drawing.Color.Blue
        AssociationIDCommand.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(AssociationIDCommand)

        TypeField = New System.Web.UI.WebControls.BoundColumn
        TypeField.HeaderText = Application(Session("Language") & " Type")
        TypeField.DataField = "C8"
        ' Hidden, holding "Primary" or "Secondary" from the query so the row's direction is kept
        ' with it.
        TypeField.Visible = False
        DataGrid1.Columns.Add(TypeField)

        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()

        '*** Does the dataset have any records? 
        '*** If not, explain to the user that no records were found. ***
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            'Not to show Zero Records Found Message if Session("gbl_SearchCriteriaString") is AccessDenied
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                ' An access-denied search blanks the label instead of showing a no-records
                ' message.
                NumFoundLabel.Text = ""
            Else
                'DE756
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this SLA.")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            'DE756
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            'Not to show the Page x of y label in case of empty dataset
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            ' DE756
            StartRecord = (DataGrid1.CurrentPageIndex + 1) * 5 - 4
            EndRecord = StartRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & StartRecord & "-" & EndRecord & " " & Application(Session("Language") & " Of") & " " & NumberOfRecords
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        myDataAdapter.Dispose()
        obj = Nothing


        Exit Sub

ErrorHandler:
        ' Errors are logged with their number and description, and the grid is hidden so no
        ' half-built table is shown.
        System.Diagnostics.Trace.TraceError("SLAAssociations.BindData: " & Err.Number & " " & Err.Description)
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = "The associations could not be loaded."
    End Sub

    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        ' The new index must be set before BindData2 runs, or the old page is rendered. Storing it
        ' in session keeps the page for later requests.
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SLAAssociationsDatagrid2PageIndex")
        Session.Add("SLAAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()
    End Sub

    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "C1_Click" Then
            Dim AssociationID As String
            ' ItemIndex is the row's position on the current page, and DataKeys returns that row's
            ' key field value.
            AssociationID = Datagrid2.DataKeys(e.Item.ItemIndex)

            'Collecting items to update
            AssociatedEAModule.SelectedIndex = 0
            ' The first entry of AssociatedEAModule is selected, and its text is overwritten with
            ' the module chosen in EAModule.
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = AssociationID
        End If

    End Sub

End Class
