' Code-behind for the worklog grid of a change record. BindData loads the worklogs of the change
' held in Session("RecordLockChangeID") through a late-bound COM business object, turns the ADO
' recordset into a DataSet, rebuilds the grid columns and writes the paging and count labels. A
' click on a row's ID copies that row's values into session keys and reloads ChangeWorklog.aspx,
' which shows the selected entry. The Yes and No handlers confirm or cancel the two-step delete
' started by DeleteWorklog, and ClearWorklog empties the entry form. The handlers share state only
' through Session keys, with the saved page index keeping paging across postbacks and redirects.
Imports ADODB
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class ChangeWorklog
    Inherits System.Web.UI.Page

#Region " Code Behind "

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Associations.Click
        ' When Session("Tracing") is "False", any runtime error jumps to Skip and the handler ends
        ' silently. Otherwise errors propagate. The same guard opens most handlers here.
        If Session("Tracing") = "False" Then On Error GoTo Skip

        ' Pending edits are saved before leaving, because the redirect ends this request.
        SaveDirtyData()

        Response.Redirect("ChangeAssociations.aspx")
Skip:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip

        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
Skip:
    End Sub

    ''' <summary>
    ''' Paging discards the current row selection and its copied values, so a row highlighted on the
    ''' old page is not carried to the new one.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("HighlightedChangeWorklog")
        Session.Remove("RecordLockChangeWorklogID")
        Session.Remove("HighlightedChangeWorklogDate")
        Session.Remove("HighlightedChangeWorklogDuration")
        Session.Remove("HighlightedChangeWorklogEntry")
        Session.Remove("ChangeWorklogEntry")
        Session.Remove("ChangeWorklogDuration")
        Session.Remove("ChangeWorklogDate")
        Session.Remove("ChangeWorklogSelectionPageIndex")

        ' The new index is stored so that BindData, here and on later loads, reapplies it before
        ' binding.
        Session.Add("ChangeWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

    ''' <summary>
    ''' There is no Handles clause. Only the command name given to the ID button column in BindData
    ''' is acted on, and other commands are ignored.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "WorklogDate_Click" Then
            ' The grid's data key for the clicked row becomes the worklog being edited.
            Dim key As String = CType(DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer)), String)

            Session.Remove("HighlightedChangeWorklog")
            Session.Add("HighlightedChangeWorklog", e.Item.ItemIndex)
            Session.Remove("RecordLockChangeWorklogID")
            Session.Add("RecordLockChangeWorklogID", key)
            Session.Remove("ChangeWorklogWorklogID")
            Session.Remove("HighlightedChangeWorklogDate")
            ' The cell indexes follow the column order built in BindData: 0 ID, 1 date, 2 agent, 3
            ' duration, 4 comments.
            Session.Add("HighlightedChangeWorklogDate", CType(e.Item.Cells(1).Text, String))
            Session.Remove("HighlightedChangeWorklogDuration")
            Session.Add("HighlightedChangeWorklogDuration", CType(e.Item.Cells(3).Text, String))
            Session.Remove("HighlightedChangeWorklogEntry")
            ' BindData HTML-encodes the comments before binding, so decoding here restores the
            ' text as it was stored.
            Session.Add("HighlightedChangeWorklogEntry", CType(Server.HtmlDecode(e.Item.Cells(4).Text), String))
            Session.Remove("ChangeWorklogEntry")
            Session.Add("ChangeWorklogEntry", CType(Server.HtmlDecode(e.Item.Cells(4).Text), String))
            Session.Remove("ChangeWorklogDuration")
            Session.Add("ChangeWorklogDuration", CType(e.Item.Cells(3).Text, String))
            Session.Remove("ChangeWorklogDate")
            Session.Add("ChangeWorklogDate", CType(e.Item.Cells(1).Text, String))

            ' The redirect reloads this page, which reads the values just placed in Session.
            Response.Redirect("ChangeWorklog.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. Without a selected change it returns and
    ''' leaves the grid as it was.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo Skip

        Dim strKeyValue As Object
        Dim MaxRows As Object
        Dim SortByField As Object = Session("gbl_SortByField")
        Dim SortByOrder As Object = Session("gbl_SortByOrder")

        Dim objRecordset As New ADODB.Recordset

        ' The parent change ID links the worklogs to their change. It is set elsewhere.
        strKeyValue = Session("RecordLockChangeID")

        If (strKeyValue Is Nothing) Then
            Return
        End If

        MaxRows = Session("MaxRows")

        Dim CriteriaString As String
        ' The change ID is joined into the criteria text as it is, so it must be a numeric ID.
        CriteriaString = "ChangeID = " & strKeyValue

        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        ' Up to 999 rows of the change are fetched, newest first.
        objRecordset = oBiz.EAGet("ChangeWorkLog", "*", CriteriaString, 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim intRecordCount, intStartDisplayingRecord, intStopDisplayingRecord As Integer

        ' The recordset's row count becomes the total in the "of N" part of the count label.
        intRecordCount = objRecordset.RecordCount

        Dim oCmd As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
        Dim oDS As DataSet = New DataSet

        ' The adapter copies the ADO recordset into a DataTable named "Results", which becomes the
        ' grid's only data source.
        oCmd.Fill(oDS, objRecordset, "Results")

        ' Comments are HTML-encoded so that markup in a worklog shows as text in the grid. Null
        ' comments are left as they are.
        For Each CommentRow As System.Data.DataRow In oDS.Tables(0).Rows
            If Not IsDBNull(CommentRow("Comments")) Then
                CommentRow("Comments") = Server.HtmlEncode(CStr(CommentRow("Comments")))
            End If
        Next

        ' The columns are cleared first. Otherwise each bind would add another set, because the
        ' columns are created in code.
        DataGrid1.Columns.Clear()

        ' Header texts come from Application items keyed by the session language followed by an
        ' English label, such as "<language> ID".
        Dim mBoundColumn As ButtonColumn
        mBoundColumn = New ButtonColumn()
        mBoundColumn.HeaderText = Application.Item(Session("Language") & " ID")
        mBoundColumn.DataTextField = "ChangeWorkLogID"
        mBoundColumn.CommandName = "WorklogDate_Click"
        mBoundColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        mBoundColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(14)
        DataGrid1.Columns.Add(mBoundColumn)

        Dim tBoundColumn As BoundColumn
        tBoundColumn = New BoundColumn()
        tBoundColumn.HeaderText = Application.Item(Session("Language") & " Date")
        tBoundColumn.DataField = "WorkLogDate"
        tBoundColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(140)
        DataGrid1.Columns.Add(tBoundColumn)

        Dim uBoundColumn As BoundColumn
        uBoundColumn = New BoundColumn()
        uBoundColumn.HeaderText = Application.Item(Session("Language") & " Agent")
        uBoundColumn.DataField = "Agent"
        uBoundColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(60)
        DataGrid1.Columns.Add(uBoundColumn)

        Dim sBoundColumn As BoundColumn
        sBoundColumn = New BoundColumn()
        sBoundColumn.HeaderText = Application.Item(Session("Language") & " Duration")
        sBoundColumn.DataField = "HoursWorked"
        sBoundColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(sBoundColumn)

        Dim vBoundColumn As BoundColumn
        vBoundColumn = New BoundColumn()
        vBoundColumn.HeaderText = Application.Item(Session("Language") & " Comments")
        vBoundColumn.DataField = "Comments"
        vBoundColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(400)
        DataGrid1.Columns.Add(vBoundColumn)

        ' The saved page index is set before DataBind, so this bind shows the saved page.
        If Not IsNothing(Session("ChangeWorklogSelectionPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ChangeWorklogSelectionPageIndex")
        End If

        DataGrid1.DataSource = oDS.Tables(0)
        DataGrid1.DataBind()

        ' An empty grid hides the paging label.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the global search criteria begin with "1=2", the no-worklogs message is left
            ' blank.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No worklogs for Change") & " " & Session("RecordLockChangeID")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' The page number shown is the zero-based index plus one. For index 2 of 4 pages it
            ' reads "Viewing Page 3 Of 4".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The range assumes 10 rows per page. At page index 2 the first row is 3*10-9 = 21,
            ' and with 7 rows on that page the last is 21+7-1 = 27, shown as "Displaying 21-27 Of"
            ' the total.
            intStartDisplayingRecord = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            intStopDisplayingRecord = intStartDisplayingRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & intStartDisplayingRecord & "-" & intStopDisplayingRecord & " " & Application.Item(Session("Language") & " Of") & " " & intRecordCount
            NumFoundLabel.ForeColor = Color.White
        End If
        oCmd.Dispose()
        oBiz = Nothing
Skip:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip

        SaveDirtyData()

        Response.Redirect("ChangeSearch.aspx")
Skip:
    End Sub

    ''' <summary>
    ''' This is the first step of a delete. The button changes to a prompt and disables itself, and
    ''' Yes and No become the only way forward.
    ''' </summary>
    Private Sub DeleteWorklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip

        DeleteWorklog.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
Skip:
    End Sub

    ''' <summary>
    ''' Completes a confirmed delete, resets the entry form, rebinds the grid and refreshes the
    ''' worklog count label.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip

        Dim intResult As Object
        Dim strChangeID, strChangeWorkLogID As String

        Dim objRecordset As New ADODB.Recordset

        Dim permstrval As Boolean
        ' Single quotes in the login ID are doubled before the permission lookup.
        permstrval = CType(CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Delete", "Change"), Boolean)
        If Not permstrval Then
            ' Without permission, a client-side message box script is written into ErrorMessage
            ' and the handler exits, leaving the form and the confirmation buttons unchanged.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Delete a Worklog.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strChangeWorkLogID = WorklogID.Text
        strChangeID = Session("RecordLockChangeID")

        Dim lngChangeWorkLogID As Long
        ' The delete runs only when the ID text parses as a Long. An empty or non-numeric ID skips
        ' the delete, but the form below is still reset.
        If strChangeWorkLogID <> "" AndAlso Long.TryParse(strChangeWorkLogID, lngChangeWorkLogID) Then
            Dim oBiz As Object
            oBiz = CreateObject("EasyAccess.biz")
            intResult = oBiz.EADelete("ChangeWorkLog", "ChangeWorkLogID= " & lngChangeWorkLogID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
        End If

        ' Removing the saved page index matters here, because otherwise BindData would restore the
        ' old page over the reset below.
        Session.Remove("RecordLockChangeWorklogID")
        Session.Remove("ChangeWorklogSelectionPageIndex")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Session.Remove("HighlightedChangeWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedChangeWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedChangeWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedChangeWorklog")
        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        ' The dirty flag is cleared after the fields are emptied, so leaving the page does not try
        ' to save the blank form.
        ClearDirtyData()

        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Change") & " " & Session("RecordLockChangeID")

        ' Returning to the first page keeps the grid off a page index that may no longer exist
        ' after a row is gone.
        If DataGrid1.Items.Count > 0 Then
            DataGrid1.CurrentPageIndex = 0
        End If
        BindData()

        'Bug 1279 Updating the Worklogs count after Deleting a Worklog.
        Dim obizData As DataSet = New DataSet
        Dim objBiz As Object
        objBiz = CreateObject("BizClass.NET")
        ' A second business object returns a DataSet of IDs only, and its row count is the number
        ' of worklogs left.
        obizData = objBiz.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The label changes only when worklogs remain. With zero rows it keeps its previous text.
        If obizData.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            ' The singular form is used for exactly one row: 1 gives "1 Worklog", and 3 gives "3
            ' Worklogs".
            If obizData.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = CType(obizData.Tables(0).Rows.Count, String) + " Worklog"
            Else
                Worklogs.Text = CType(obizData.Tables(0).Rows.Count, String) + " Worklogs"
            End If
        End If
        obizData.Dispose()
        objBiz = Nothing
Skip:
    End Sub

    ''' <summary>
    ''' Cancelling the delete restores the button and disables Yes and No. Nothing in Session
    ''' changes.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' Empties the entry form and drops the selected worklog, so the next save is treated as a new
    ''' entry.
    ''' </summary>
    Private Sub ClearWorklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click
        If Session("Tracing") = "False" Then On Error GoTo Skip

        Session.Remove("RecordLockChangeWorklogID")
        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Session.Remove("ChangeWorklogSelectionPageIndex")
        Session.Remove("HighlightedChangeWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedChangeWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedChangeWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedChangeWorklog")
        WorklogID.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Change") & " " & Session("RecordLockChangeID")

        ' The dirty flag is cleared after the fields are emptied, for the same reason as after a
        ' delete.
        ClearDirtyData()

        BindData()
        ' The redirect reloads the page fresh without the removed session keys.
        Response.Redirect("ChangeWorklog.aspx")
Skip:
    End Sub

#End Region

End Class
