Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Lists every item tied to the project's Tier1 in DataGrid1, sorted by the column and
    ''' direction kept in session, then sets the page and count labels. All queried tables are
    ''' aliased to the same columns C1 to C7, so their rows can share one grid. When
    ''' Session("Tracing") is "False", any error lands in PROC_ERR and shows in NumFoundLabel;
    ''' otherwise it is raised to the caller.
    ''' </summary>
    Public Sub BindData1()
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' On first use the defaults give an order of "C1 Desc", which sorts by item ID, highest
        ' first.
        If IsNothing(Session("ProjectItemSortOrder")) Then
            Session.Add("ProjectItemSortOrder", "Desc")
        End If
        If IsNothing(Session("ProjectItemSortColumn")) Then
            Session.Add("ProjectItemSortColumn", "C1")
        End If
        ' Index 0 is the Item ID column, which is added first below, so the default highlight
        ' matches the default sort column.
        If IsNothing(Session("ProjectItemSortColumnNumber")) Then
            Session.Add("ProjectItemSortColumnNumber", 0)
        End If

        Dim rs As New ADODB.Recordset
        Dim TotalNumberRecords
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim col As ButtonColumn
        Dim col3 As BoundColumn
        Dim col4 As BoundColumn
        Dim col5 As BoundColumn
        Dim col6 As BoundColumn
        Dim sString As String
        Dim oBiz

        'do database stuff
        sString = "Change.ChangeID as C1, " & _
        "Cast(Change.Summary as nvarchar(255)) As C2, " & _
        "'Change' as C3, " & _
        "Change.Sequence as C4, " & _
        "Change.Tier1 as C5, " & _
        "Change.Tier2 as C6, " & _
        "Change.Sequence as C7 " & _
        "from Change " & _
        "where Change.ChangeID > 0 " & _
        "and Change.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' "

        ' Plain union removes rows that are identical in all seven columns. Change, Incident and
        ' Requisition keep only IDs above 0, while Problem and KnownError have no ID filter.
        sString = sString & " union " & _
        "select Incident.IncidentID as C1, " & _
        "Cast(Incident.Summary as nvarchar(255)) As C2, " & _
        "'Incident' as C3, " & _
        "Incident.Sequence as C4, " & _
        "Incident.Product as C5, " & _
        "Incident.Version as C6, " & _
        "Incident.Sequence as C7 " & _
        "from Incident " & _
        "where (Incident.Product = '" & Replace(Session("ProjectTier1"), "'", "''") & "' " & _
        " And Incident.IncidentID > 0)"

        sString = sString & " union " & _
        "select Problem.ProblemID as C1, " & _
        "Cast(Problem.Summary as nvarchar(255)) As C2, " & _
        "'Problem' as C3, " & _
        "Problem.Sequence as C4, " & _
        "Problem.Tier1 as C5, " & _
        "Problem.Tier2 as C6, " & _
        "Problem.Sequence as C7 " & _
        "from Problem " & _
        "where Problem.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' " & _
        " "

        sString = sString & " union " & _
        "select KnownError.KnownErrorID as C1, " & _
        "Cast(KnownError.Summary as nvarchar(255)) As C2, " & _
        "'KnownError' as C3, " & _
        "KnownError.Sequence as C4, " & _
        "KnownError.Tier1 as C5, " & _
        "KnownError.Tier2 as C6, " & _
        "KnownError.Sequence as C7 " & _
        "from KnownError " & _
        "where KnownError.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' " & _
        " "

        sString = sString & " union " & _
        "select Requisition.RequisitionID as C1, " & _
        "Cast(Requisition.Summary as nvarchar(255)) As C2, " & _
        "'Requisition' as C3, " & _
        "Requisition.Sequence as C4, " & _
        "Requisition.Product as C5, " & _
        "Requisition.Version as C6, " & _
        "Requisition.Sequence as C7 " & _
        "from Requisition " & _
        "where (Requisition.Product = '" & Replace(Session("ProjectTier1"), "'", "''") & "' " & _
        " And Requisition.RequisitionID > 0)"

        ' sString has no leading select and ends with Task's column list without a from clause. It
        ' is only ever passed as EAGet's field list, with "Task" as the table.
        sString = sString & " union " & _
        "select Task.TaskID as C1, " & _
        "Cast(Task.Summary as nvarchar(255)) as C2, " & _
        "'Task' as C3, " & _
        "Task.Sequence as C4, " & _
        "Task.Tier1 as C5, " & _
        "Task.Tier2 as C6, " & _
        "Task.Sequence as C7 "

        oBiz = CreateObject("EasyAccess.biz")

        ' The query is narrowed to a phase only when a phase with non-blank text is chosen and
        ' Session("ShowPhaseItems") is True. Every other case takes the full union together with
        ' all of the project's ProjectItem rows.
        If Not IsNothing(Phase.SelectedItem) Then
            If Trim(Phase.SelectedItem.Text) <> "" Then
                If Session("ShowPhaseItems") = True Then
                    ' Only ProjectItem rows are read here, so the Change, Incident and other
                    ' tables are not queried. CLng raises an error if the phase value is not
                    ' numeric.
                    rs = oBiz.EAGet("ProjectItem", _
                                                "ProjectItem.ProjectItemID as C1, " & _
                                                "ProjectItem.ItemName as C2, " & _
                                                "'ProjectItem' as C3, " & _
                                                "ProjectItem.Sequence as C4, " & _
                                                "ProjectItem.Tier1 as C5, " & _
                                                "ProjectItem.ProjectPhase as C6, " & _
                                                "ProjectItem.Sequence as C7", _
                                                "ProjectItem.ProjectID = " & Session("RecordLockProjectID") & " And ProjectItem.ProjectPhaseID = " & CLng(Phase.SelectedItem.Value), _
                                                9999, _
                                                Session("ProjectItemSortColumn") & " " & Session("ProjectItemSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    ' The condition passed as the where text carries the rest of the union, so the
                    ' ProjectItem rows are joined after Task's Tier1 filter. The order argument
                    ' pairs the session values, for example "C4 Asc".
                    rs = oBiz.EAGet("Task", sString, "Task.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  " & _
                                                "union select ProjectItem.ProjectItemID as C1, " & _
                                                "ProjectItem.ItemName as C2, " & _
                                                "'ProjectItem' as C3, " & _
                                                "ProjectItem.Sequence as C4, " & _
                                                "ProjectItem.Tier1 as C5, " & _
                                                "ProjectItem.ProjectPhase as C6, " & _
                                                "ProjectItem.Sequence as C7 " & _
                                                "from ProjectItem " & _
                                                "where ProjectItem.ProjectID = " & Session("RecordLockProjectID"), _
                                                9999, _
                                                Session("ProjectItemSortColumn") & " " & Session("ProjectItemSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If
            Else
                rs = oBiz.EAGet("Task", sString, "Task.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  " & _
                                        "union select ProjectItem.ProjectItemID as C1, " & _
                                        "ProjectItem.ItemName as C2, " & _
                                        "'ProjectItem' as C3, " & _
                                        "ProjectItem.Sequence as C4, " & _
                                        "ProjectItem.Tier1 as C5, " & _
                                        "ProjectItem.ProjectPhase as C6, " & _
                                        "ProjectItem.Sequence as C7 " & _
                                        "from ProjectItem " & _
                                        "where ProjectItem.ProjectID = " & Session("RecordLockProjectID"), _
                                        9999, _
                                        Session("ProjectItemSortColumn") & " " & Session("ProjectItemSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
        Else
            rs = oBiz.EAGet("Task", sString, "Task.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  " & _
                                    "union select ProjectItem.ProjectItemID as C1, " & _
                                    "ProjectItem.ItemName as C2, " & _
                                    "'ProjectItem' as C3, " & _
                                    "ProjectItem.Sequence as C4, " & _
                                    "ProjectItem.Tier1 as C5, " & _
                                    "ProjectItem.ProjectPhase as C6, " & _
                                    "ProjectItem.Sequence as C7 " & _
                                    "from ProjectItem " & _
                                    "where ProjectItem.ProjectID = " & Session("RecordLockProjectID"), _
                                    9999, _
                                    Session("ProjectItemSortColumn") & " " & Session("ProjectItemSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' This count of all returned rows is the "of N" total shown below, not the count for one
        ' page.
        TotalNumberRecords = rs.RecordCount

        da = New OleDbDataAdapter
        ds = New DataSet
        ' The recordset's rows are copied into a new table named "Results". Because the DataSet is
        ' new, Tables(0) below is that table.
        da.Fill(ds, rs, "Results")

        ' The columns are rebuilt on every call, so repeated binds do not pile up duplicates.
        ' Their order fixes the indexes used at 244: 0 is Item ID, 1 Item Type, 2 Phase, 3
        ' Sequence and 4 Name or Summary.
        DataGrid1.Columns.Clear()

        col = New ButtonColumn
        ' Header text is looked up in Application by language plus a phrase. For example, with
        ' Language "English" the key is "English Item ID".
        col.HeaderText = Application(Session("Language") & " Item ID")
        col.DataTextField = "C1"
        col.CommandName = "ProjectItemID_Click"
        col.ItemStyle.ForeColor = System.Drawing.Color.Blue
        ' Each SortExpression is the column's alias, the same form that ProjectItemSortColumn
        ' holds.
        col.SortExpression = "C1"
        DataGrid1.Columns.Add(col)

        col3 = New BoundColumn
        col3.HeaderText = Application(Session("Language") & " Item Type")
        col3.DataField = "C3"
        col3.SortExpression = "C3"
        DataGrid1.Columns.Add(col3)

        col5 = New BoundColumn
        col5.HeaderText = Application(Session("Language") & " Phase")
        col5.DataField = "C6"
        col5.SortExpression = "C6"
        DataGrid1.Columns.Add(col5)


        col6 = New BoundColumn
        col6.HeaderText = Application(Session("Language") & " Sequence")
        col6.DataField = "C4"
        col6.SortExpression = "C4"
        DataGrid1.Columns.Add(col6)

        col4 = New BoundColumn
        col4.HeaderText = Application(Session("Language") & " Item Name / Summary")
        col4.DataField = "C2"
        col4.SortExpression = "C2"
        DataGrid1.Columns.Add(col4)


        ' Going back to page 0 stops DataBind from asking for a page past the end. For example,
        ' with a PageSize of 20, page index 3 and 45 rows, 3*20=60 is at least 45, so the grid
        ' resets.
        If TotalNumberRecords < 5 OrElse DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= ds.Tables(0).Rows.Count Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides the grid and both labels.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                'do nothing because this is a De'f click - no reason to believe there are no items
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Project items were found.")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Visible = True
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            DataGrid1.Visible = True
            PageLabel1.ForeColor = Color.White

            NumFoundLabel.Visible = True
            ' This works out the range for a page of 20 rows. For example, page index 2 gives
            ' (3*20)-19=41, and 7 items on that page give an end of 47.
            Dim RecordNumberStart As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim RecordNumberEnd As Integer = RecordNumberStart + DataGrid1.Items.Count - 1
            If Not IsNothing(Phase.SelectedItem) AndAlso Trim(Phase.SelectedItem.Text) <> "" Then
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & RecordNumberStart & "-" & RecordNumberEnd & " " & Application(Session("Language") & " Of") & " " & TotalNumberRecords & " for Phase " & Phase.SelectedItem.Text
            Else
                NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & RecordNumberStart & "-" & RecordNumberEnd & " " & Application(Session("Language") & " Of") & " " & TotalNumberRecords
            End If
            NumFoundLabel.ForeColor = Color.White
        End If

        da.Dispose()
        oBiz = Nothing

        ' The stored index must be within 0 to 4, the five columns added above. This runs even
        ' when the grid is hidden.
        DataGrid1.Columns(Session("ProjectItemSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("ProjectItemSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro
        Exit Sub

' Reached only when Tracing is "False". The error text replaces the count label.
PROC_ERR:
        NumFoundLabel.Visible = True
        NumFoundLabel.Text = Err.Description
        NumFoundLabel.ForeColor = Color.White
        Exit Sub

    End Sub


    ''' <summary>
    ''' Abandoning the session first clears every session value, so Login.aspx starts without the
    ''' old state.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Session.Abandon()
        Response.Redirect("Login.aspx")

PROC_ERR: Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the time given by EasyAccess.biz. When Tracing is "False" and the call fails, the
    ''' function exits with the default Date value.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim oBiz
        oBiz = CreateObject("EasyAccess.biz")

        Return oBiz.GetServerTime
        oBiz = Nothing

PROC_ERR: Exit Function
    End Function

    ''' <summary>
    ''' Saves pending edits first, because the redirect ends the response and nothing after it runs.
    ''' The target page is read from Session("ConsolePage").
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

PROC_ERR: Exit Sub
    End Sub

    ''' <summary>
    ''' Edits are saved before the redirect, in the same order and for the same reason as
    ''' MainConsole_Click.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

PROC_ERR: Exit Sub
    End Sub

End Class
