' Lists the associations that link to or from the session's locked Problem record in a paged grid,
' and handles paging and row commands for a second grid. BindData builds a two-part query on the
' Problem ID, fetches it through the EasyAccess.biz object, copies the ADO recordset into a
' DataSet and rebuilds DataGrid1's columns before binding. The page handler stores Datagrid2's
' page index in session and rebinds. The click handler copies the clicked row's key into the
' module ID field. Error trapping is switched on only when the session's Tracing value is "False".
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb

Partial Class ProblemAssociations
    Inherits System.Web.UI.Page


    'Database Results to Datagrid

    Sub BindData()
        ' Errors are only trapped when Tracing is "False". A trapped error jumps to the end, where
        ' it is logged, the grid is hidden and a message is shown.
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Renamed
        End If

        ' Create result object
        Dim cmd As New ADODB.Recordset
        Dim myQuery As String

        'List associations which can be modified by the logged in User.
        myQuery = " (EAModule = 'Problem' And EAModuleID = " & Session("RecordLockProblemID") & ") "
        ' The criteria open with a bare condition and then append a Union with a second Select, so
        ' the text forms one query only where it follows the first select's filter.
        myQuery += " Union "
        myQuery += "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, "
        ' Both selects alias C1 to C8 the same way so the union rows line up. This branch, where
        ' the Problem is the associated side, shows the primary end tagged 'Primary', while the
        ' EAGet column list shows the associated end tagged 'Secondary', so each row describes the
        ' record at the other end.
        myQuery += " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
                    " from Association where ( AssociatedEAModule = 'Problem' And AssociatedEAModuleID = " & Session("RecordLockProblemID") & ")"

        ' Modify this to make the grid smaller or larger.
        Dim MaxRows = Session("MaxRows")

        Dim bizObject = CreateObject("EasyAccess.biz")
        ' Rows are sorted by module (C3) and then by newest CreateDate first.
        cmd = bizObject.EAGet("Association", _
                        "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", _
                        myQuery, _
                        MaxRows, _
                        "C3, CreateDate Desc", _
                        Session("LoginType"), _
                        Session("LoginID"), _
                        Session.SessionID)

        ' Add results for counting purposes
        Dim RecordCount
        ' The total is read from the recordset before the fill and becomes the "Of" figure in the
        ' range label.
        RecordCount = cmd.RecordCount

        Dim myDataAdapter As New OleDbDataAdapter
        Dim myDataSet As New DataSet

        ' Fill the DataSet.
        myDataAdapter.Fill(myDataSet, cmd, "Results")

        ' Clear them out if there is a prior search
        DataGrid1.Columns.Clear()

        ' Create BoundColumns
        Dim boundcol As New BoundColumn
        ' Header text comes from Application entries keyed by the session language followed by the
        ' label.
        boundcol.HeaderText = Application(Session("Language") & " Association Type")
        boundcol.DataField = "C2"
        DataGrid1.Columns.Add(boundcol)

        Dim EditColumn As New ButtonColumn
        EditColumn.HeaderText = Application(Session("Language") & " Module")
        EditColumn.DataTextField = "C3"
        EditColumn.CommandName = "Description_Click"
        EditColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(EditColumn)

        Dim boundcol4 As New BoundColumn
        boundcol4.HeaderText = Application(Session("Language") & " ID")
        boundcol4.DataField = "C4"
        DataGrid1.Columns.Add(boundcol4)

        Dim boundcol5 As New BoundColumn
        boundcol5.HeaderText = Application(Session("Language") & " Item Description")
        boundcol5.DataField = "C5"
        DataGrid1.Columns.Add(boundcol5)

        Dim boundcol6 As New BoundColumn
        boundcol6.HeaderText = Application(Session("Language") & " Status")
        boundcol6.DataField = "C6"
        DataGrid1.Columns.Add(boundcol6)

        Dim boundcol2 As New BoundColumn
        boundcol2.HeaderText = Application(Session("Language") & " ID")
        boundcol2.DataField = "C1"
        ' The association ID (C1) and, below, the Primary/Secondary tag (C8) are bound but not
        ' displayed.
        boundcol2.Visible = False
        DataGrid1.Columns.Add(boundcol2)

        Dim EditColumn2 As New ButtonColumn
        EditColumn2.HeaderText = Application(Session("Language") & " Modify")
        EditColumn2.DataTextField = "C7"
        EditColumn2.CommandName = "AssociationID_Click"
        EditColumn2.ItemStyle.ForeColor = Color.Blue
        EditColumn2.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(EditColumn2)

        Dim boundcol3 As New BoundColumn
        boundcol3.HeaderText = Application(Session("Language") & " Type")
        boundcol3.DataField = "C8"
        boundcol3.Visible = False
        DataGrid1.Columns.Add(boundcol3)


        ' Assign to DataSet
        DataGrid1.DataSource = myDataSet.Tables(0)

        'Bind DataSet
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are both hidden.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False

            DataGrid1.Visible = False

            ' Saved criteria starting with "1=2" leave the message blank instead of reporting no
            ' associations.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then

                NumFoundLabel.Text = ""

            Else

                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this Problem.")

            End If

        Else

            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount

            PageLabel1.Visible = True
            DataGrid1.Visible = True

            Dim iFirstRec As Integer
            Dim iLastRec As Integer

            ' The range assumes five rows per page: on page index 2 the first row is (3*5)-4 = 11,
            ' and with 5 items the last is 15.
            iFirstRec = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            iLastRec = iFirstRec + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & iFirstRec & "-" & iLastRec & " " & Application(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = Color.Black

        End If

        myDataAdapter.Dispose()
        bizObject = Nothing
        ' Leaving here keeps the normal path from running the error block below.
        Exit Sub
Error_Renamed:
        ' The error is written to trace output, and the grid is replaced by a red message.
        System.Diagnostics.Trace.TraceError("ProblemAssociations.BindData: " & Err.Description)
        DataGrid1.Visible = False
        PageLabel1.Visible = False
        NumFoundLabel.Text = "Unable to load associations."
        NumFoundLabel.ForeColor = Color.Red

    End Sub
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Renamed
        End If

        Datagrid2.CurrentPageIndex = e.NewPageIndex

        ' Removing and re-adding the key replaces the stored page index.
        Session.Remove("ProblemAssociationsDatagrid2PageIndex")
        Session.Add("ProblemAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()
' A trapped error lands here, and the handler returns with no message or rebind.
Error_Renamed:

    End Sub
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Renamed
        End If

        ' Only the C1_Click command is acted on, and other commands do nothing.
        If e.CommandName = "C1_Click" Then

            Dim EAModuleIDf As String
            ' The module ID comes from the clicked row's DataKeys entry, not from any cell text.
            EAModuleIDf = Datagrid2.DataKeys(e.Item.ItemIndex)
            AssociatedEAModule.SelectedIndex = 0
            ' The first AssociatedEAModule entry is selected and relabelled with the EAModule
            ' choice.
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = EAModuleIDf

        End If
Error_Renamed:

    End Sub

End Class
