' Lists every SLA record in a paged grid and sends the user to SLA.aspx for the row they pick.
' BindData pulls all rows from a late-bound business object as an ADO recordset and copies them
' into a DataSet. It then rebuilds the grid columns with headers looked up in Application under
' the session's language prefix, binds the grid, and fills in the page and count labels. The
' paging and click handlers share state with other pages through Session keys SLAPageIndex,
' HighlightedSLAID and RecordLockSLAID, then rebind or redirect.
Imports EA
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Web
Partial Class sla
    Inherits System.Web.UI.Page

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Removing the key first means Add replaces any value left from an earlier page change.
        Session.Remove("SLAPageIndex")
        Session.Add("SLAPageIndex", DataGrid1.CurrentPageIndex)
        ' The stored highlight is a row position, so it would point at the wrong row once a
        ' different page is shown.
        Session.Remove("HighlightedSLAID")
        BindData()
    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "SLAID_Click" Then
            ' The key is looked up by the clicked row's position on the current page.
            Dim SLAID As String = Me.DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSLAID")
            ' This stores the row index within the page, not the SLAID.
            Session.Add("HighlightedSLAID", e.Item.ItemIndex)
            Session.Remove("RecordLockSLAID")
            Session.Add("RecordLockSLAID", SLAID)
            Response.Redirect("SLA.aspx")
        End If
    End Sub

    Sub BindData()
        If Session("Tracing") = "False" Then
            ' When tracing is off, any error jumps to SubExit and skips the remaining binding and
            ' label steps. Otherwise errors propagate.
            On Error GoTo SubExit
        End If
        Dim myRecordSet As New ADODB.Recordset
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' The "1=1" criterion applies no filter, and 99999 caps the row count, so the grid pages
        ' locally over the full sorted set.
        myRecordSet = bizObject.EAGet("SLA", "*", "1=1", 99999, "SLAID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim Mydata As Object
        ' The total is kept because the grid shows only one page, and the "of N" label needs the
        ' full count.
        Mydata = myRecordSet.RecordCount
        Dim DataAdapter As New OleDbDataAdapter
        Dim DataSet As New DataSet
        DataAdapter.Fill(DataSet, myRecordSet, "Results")
        ' Columns are rebuilt on every bind, so clearing them prevents duplicates.
        DataGrid1.Columns.Clear()
        Dim SLAIDCol As New ButtonColumn
        SLAIDCol.HeaderText = Application.Item(Session("Language") & " ID")
        SLAIDCol.DataTextField = "SLAID"
        ' This must match the CommandName that DataGrid1_Click checks for.
        SLAIDCol.CommandName = "SLAID_Click"
        SLAIDCol.ItemStyle.ForeColor = Drawing.Color.Blue
        SLAIDCol.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(SLAIDCol)
        Dim SLANameCol As New BoundColumn
        SLANameCol.HeaderText = Application.Item(Session("Language") & " Name")
        SLANameCol.DataField = "SLAName"
        SLANameCol.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(SLANameCol)
        Dim SLAStartCriteria As New BoundColumn
        SLAStartCriteria.HeaderText = Application.Item(Session("Language") & " Start Criteria")
        SLAStartCriteria.DataField = "SLAStartCriteria"
        SLAStartCriteria.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(SLAStartCriteria)
        Dim SLAEndCriteria As New BoundColumn
        SLAEndCriteria.HeaderText = Application.Item(Session("Language") & " End Criteria")
        SLAEndCriteria.DataField = "SLAEndCriteria"
        SLAEndCriteria.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(SLAEndCriteria)
        Dim SLAMeasurement As New BoundColumn
        SLAMeasurement.HeaderText = Application.Item(Session("Language") & " Measurement")
        SLAMeasurement.DataField = "SLAMeasurement"
        SLAMeasurement.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(SLAMeasurement)
        Dim EAModuleCol As New BoundColumn
        EAModuleCol.HeaderText = Application.Item(Session("Language") & " EAModule")
        EAModuleCol.DataField = "EAModule"
        EAModuleCol.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(EAModuleCol)

        DataGrid1.DataSource = DataSet.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = Drawing.Color.White
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim StartRecord As Integer
            Dim EndRecord As Integer

            ' The math assumes ten rows per page. For example, page index 2 gives 3*10-9=21, and
            ' four rows on that page give 21-24.
            StartRecord = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            EndRecord = StartRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & StartRecord & "-" & EndRecord & " " & Application.Item(Session("Language") & " Of") & " " & Mydata
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        DataAdapter.Dispose()
        bizObject = Nothing
SubExit:
    End Sub
End Class
