Imports System.Web.UI.WebControls

Partial Class TaskAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim ID As String
        Dim RecordType As String

        If e.CommandName = "AssociationID_Click" Then
            ID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("TaskAssociationsPageIndex")
            Session.Add("TaskAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockTaskAssociationID")
            ' Cells(5) and Cells(7) depend on the column order built in BindData: 5 is the hidden
            ' C1 association ID and 7 is the hidden C8 Primary or Secondary marker. Adding or
            ' moving a column there breaks these reads.
            Session.Add("RecordLockTaskAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedTaskAssociationID")
            Session.Add("HighlightedTaskAssociationID", e.Item.ItemIndex)
            Session.Remove("TaskAssociationOrder")
            Session.Add("TaskAssociationOrder", e.Item.Cells(7).Text)
            ' Session values are written before the redirect so the reloaded page can restore the
            ' grid page, the lock ID and the highlighted row.
            Response.Redirect("TaskAssociations.aspx")
        End If

        If e.CommandName = "C1_Click" Then
            Dim myID As String
            myid = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("TaskAssociationsDatagrid2PageIndex")
            Session.Add("TaskAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = myId
            AssociatedID.Text = Session("CurrentTask")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            'set the highlighted item
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            ' The highlight colours are set on the clicked item before BindData2 rebinds the grid.
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            ' A stored task summary is preferred. Otherwise a localized "Task" label plus the
            ' current task ID is used.
            If Not IsNothing(Session("TaskSummary")) Then
                PrimaryDescription.Text = Session("TaskSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session("Language") & " Task") & " " & Session("CurrentTask")
            End If

            '*************************************************************************
            'handle the highlighted row
            '*************************************************************************
            Session.Remove("TaskHighlightedModuleAssociationID")
            Session.Add("TaskHighlightedModuleAssociationID", e.Item.ItemIndex)

            BindData2()

        End If

        If e.CommandName = "Description_Click" Then
            RecordType = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' Cells(2) is the C4 column holding the linked record's ID.
            ID = e.Item.Cells(2).Text
            ' RecordType picks the dirty data to clear, names the session keys and gives the
            ' target page. A type not listed here clears nothing but still redirects to RecordType
            ' & ".aspx".
            If RecordType = "Incident" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearIncidentDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Problem" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearProblemDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "KnownError" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearKnownErrorDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Change" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearChangeDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Task" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearTaskDirtyData()
                SecurityObject = Nothing
            End If

            If RecordType = "Asset" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearAssetDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Component" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearComponentDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Software" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearSoftwareDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Requisition" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearRequisitionDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "PurchaseOrder" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearPurchaseOrderDirtyData()
                SecurityObject = Nothing
            End If
            If RecordType = "Project" Then
                Dim SecurityObject As New bizClass
                SecurityObject.ClearProjectDirtyData()
                SecurityObject = Nothing
            End If
            Session.Remove("TaskAssociationsPageIndex")
            'exercise a little discipline
            'we want to know if anyone comes in to this screen from here
            'we only need to come in here one time.
            'we can then get the request from one of two sources
            Session.Remove("RecordLock" & RecordType & "IDTryAndGetLock")
            ' Both keys get the same ID, and each is removed first so that only the latest
            ' selection is held.
            Session.Add("RecordLock" & RecordType & "IDTryAndGetLock", ID)
            Session.Remove("RecordLock" & RecordType & "ID")
            Session.Add("RecordLock" & RecordType & "ID", ID)
            Response.Redirect(RecordType & ".aspx")
        End If
    End Sub
    Public Sub BindData()
        If Session("Tracing") = "False" Then
            ' The error trap is set only when Tracing is exactly "False". Then any runtime error,
            ' such as a task ID that fails to parse, jumps to the label near the end, skips the
            ' rest of the binding and shows the error. With any other value, errors propagate.
            On Error GoTo TravelToTracingPage
        End If
        '****************************************************
        '
        'this is the primary Grid. It is filled with everything that is associated to the current Task
        '
        '****************************************************
        Dim associationRows As New ADODB.Recordset

        '*************************************************
        '
        'here we will show all associations (general) that are ABOUT our Task
        '
        '*************************************************

        'the task id goes into the where clause as a plain number
        Dim TaskID As String = Long.Parse(CStr(Session("RecordLockTaskID")), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)

        'get the records associated with this task ADO-like disconnected recordset
        Dim whereClause As String = " (EAModule = 'Task' And EAModuleID = " & TaskID & ") "

        ' The criteria starts as a bare condition and then unions a second select. A union pairs
        ' columns by position, so that select and the field list passed to EAGet must keep the
        ' same nine columns in the same order: C1 to C8, then CreateDate.
        whereClause &= " Union "

        'This SQL Statement will get us all of the Relevant Associations to this task period.
        whereClause &= "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4,  PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
                                  " from Association where ( AssociatedEAModule = 'Task' And AssociatedEAModuleID = " & TaskID & ")"

        'get max rows
        Dim MaxRows As Object
        ' MaxRows caps the rows EAGet returns, so the record count shown later cannot exceed it.
        MaxRows = Session("MaxRows")

        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        associationRows = bizObject.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", whereClause, MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim iRecCount As Object
        iRecCount = associationRows.RecordCount

        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        Dim dsPageInfo As New Data.DataSet

        ' Fill copies the ADO recordset into a DataSet table named "Results", and the grid binds
        ' to the first table.
        adapter.Fill(dsPageInfo, associationRows, "Results")

        ' Columns are cleared and rebuilt on every bind, so repeated calls do not add duplicate
        ' columns.
        DataGrid1.Columns.Clear()

        'column 1 is really important.
        'it has to be a bound column.
        'it will store the type of module we have right now.
        'incident
        'problem
        'knownerror
        Dim Column1 As New BoundColumn
        Column1.HeaderText = Application.Item(Session("Language") & " Association Type")
        Column1.DataField = "C2"
        DataGrid1.Columns.Add(Column1)

        'colulmn 2 is really important.
        'It indicates which EAModule the association is associated to.
        Dim Column2 As New ButtonColumn()
        Column2.HeaderText = Application.Item(Session("Language") & " Module")
        Column2.DataTextField = "C3"
        Column2.CommandName = "Description_Click"
        Column2.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(Column2)

        'it has to be a bound column
        'if it is not bound we can never get the ID field
        Dim Column3a As New BoundColumn
        Column3a.HeaderText = Application.Item(Session("Language") & " ID")
        Column3a.DataField = "C4"
        DataGrid1.Columns.Add(Column3a)

        Dim Column3 As New BoundColumn
        Column3.HeaderText = Application.Item(Session("Language") & " Item Description")
        Column3.DataField = "C5"
        DataGrid1.Columns.Add(Column3)

        Dim Column3b As New BoundColumn
        Column3b.HeaderText = Application.Item(Session("Language") & " Status")
        Column3b.DataField = "C6"
        DataGrid1.Columns.Add(Column3b)

        'this column should be hidden.
        'it has to be a bound column.
        'it will store the association id.
        Dim Column4 As New BoundColumn
        Column4.HeaderText = Application.Item(Session("Language") & " ID")
        Column4.DataField = "C1"
        Column4.Visible = False
        DataGrid1.Columns.Add(Column4)

        'this is an important column
        'It shows the user the unique association ID so that if make a modification to the data. We always have a link directly back to the parent
        'we can alwasy get back around to the parent using this id
        Dim Column4a As New ButtonColumn()
        Column4a.HeaderText = Application.Item(Session("Language") & " Modify")
        Column4a.DataTextField = "C7"
        Column4a.CommandName = "AssociationID_Click"
        Column4a.ItemStyle.ForeColor = Drawing.Color.Blue
        Column4a.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(Column4a)

        'this is an important column
        'It shows the user the unique underlying type of association. It will be Primary or Secondary
        'It is only important for server side logic
        'it tells the server side logic how to deal with a delete operation
        Dim Column5 As New BoundColumn
        Column5.HeaderText = (Application.Item(Session("Language") & " Type"))
        Column5.DataField = "C8"
        Column5.Visible = False
        DataGrid1.Columns.Add(Column5)

        DataGrid1.DataSource = dsPageInfo.Tables(0)
        DataGrid1.DataBind()
        'everything must be bound to show the ID field.

        'depending upon what you find with regards to records.
        'write the appropriate message to the screen.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("TaskAssociationSearchCriteria"), 3) = "1=2" Then
                'do not say anything
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Associations found for this Task.")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            'get current page info
            Dim CurrentPage As Integer
            ' The end of the range uses the items actually on the page, so a short last page shows
            ' its true upper bound.
            Dim CalcNumShowing1 As Integer
            Dim CalcNumShowing2 As Integer
            CurrentPage = (DataGrid1.CurrentPageIndex + 1)
            ' The 5 must match the grid's page size. For example, page 3 starts at 3*5-4 = 11, and
            ' with 4 items on that page the label reads 11-14.
            CalcNumShowing1 = ((CurrentPage * 5) - 4)
            CalcNumShowing2 = CalcNumShowing1 + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CalcNumShowing1 & "-" & CalcNumShowing2 & " " & Application.Item(Session("Language") & " Of") & " " & iRecCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
TravelToTracingPage:
        If Err.Number <> 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = Err.Description
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        '***************************************
        'ok, lets clean up everything
        '***************************************
        If Not associationRows Is Nothing AndAlso associationRows.State = ADODB.ObjectStateEnum.adStateOpen Then associationRows.Close()
        If Not adapter Is Nothing Then adapter.Dispose()
        bizObject = Nothing
    End Sub

    ''' <summary>
    ''' The new page index is saved in the session as well as on the grid, so a later request can
    ''' restore it.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("TaskAssociationsDatagrid2PageIndex")
        Session.Add("TaskAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()
    End Sub
    ''' <summary>
    ''' This handler only fills the module selection and module ID. It does not highlight the row or
    ''' rebind the grid.
    ''' </summary>
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "C1_Click" Then
            Dim myID As String
            myid = Datagrid2.DataKeys(e.Item.ItemIndex)
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = myId
        End If
    End Sub

End Class
