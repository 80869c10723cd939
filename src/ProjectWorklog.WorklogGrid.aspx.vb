' Shows a project's worklog entries in a paged grid and handles selecting and deleting them,
' passing state between requests through Session. BindData reads the project ID from session and
' fetches that project's worklogs through the EasyAccess.biz COM object. It copies them into a
' DataSet, rebuilds the grid columns and sets the paging labels. Paging and row selection write
' highlight and entry values into session, and a row click redirects to ProjectWorklog.aspx.
' Deletion takes two clicks: DeleteWorklog enables Yes and No, No restores the button, and Yes
' checks permission, deletes, resets the form and session, repopulates Tier2 and rebinds.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports FreeTextBoxControls

Partial Public Class ProjectWorklog
    Inherits System.Web.UI.Page

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' Use the page index the grid asks for; BindData reads CurrentPageIndex to build the page
        ' labels.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' The stored highlight is a page-relative ItemIndex, so on a new page it would point at a
        ' different record; clear all highlight and entry keys for that reason.
        Session.Remove("HighlightedProjectWorklog")
        Session.Remove("RecordLockProjectWorklogID")
        Session.Remove("HighlightedProjectWorklogDate")
        Session.Remove("HighlightedProjectWorklogDuration")
        Session.Remove("HighlightedProjectWorklogEntry")
        Session.Remove("ProjectWorklogEntry")
        Session.Remove("ProjectWorklogDuration")
        Session.Remove("ProjectWorklogDate")

        Session.Remove("ProjectWorklogSelectionPageIndex")
        ' Keep the new page index in session under ProjectWorklogSelectionPageIndex; Yes_Click
        ' removes this key and goes back to page 0.
        Session.Add("ProjectWorklogSelectionPageIndex", DataGrid1.CurrentPageIndex)

        BindData()

    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        'As the row select button was clicked, 
        '  a) Get all the infomration from the cells in the row clicked put the text of the cells for User text boxes
        '  b) Get the Item Key Relating to the Selected Record &
        '  c) Change to the ProjectWorklog Page
        If e.CommandName = "WorkLogDate_Click" Then

            Dim RecordLockProjectWorklogID As String
            ' DataKeys is indexed by the row's position on the current page and gives the
            ' worklog's key value.
            RecordLockProjectWorklogID = DataGrid1.DataKeys(e.Item.ItemIndex)

            'Highlight the entire row
            Session.Remove("HighlightedProjectWorklog")
            ' ItemIndex counts rows on the current page only (0 to 9 at ten rows per page), not
            ' across the whole result.
            Session.Add("HighlightedProjectWorklog", e.Item.ItemIndex)

            Session.Remove("RecordLockProjectWorklogID")
            Session.Add("RecordLockProjectWorklogID", RecordLockProjectWorklogID)

            Session.Remove("HighlightedProjectWorklogDate")
            ' Cell positions follow the column order built in BindData: 0 is the ID button, 1 is
            ' Date, 2 is Agent, 3 is Duration (HoursWorked), and 4 is Comments.
            Session.Add("HighlightedProjectWorklogDate", e.Item.Cells(1).Text)

            Session.Remove("HighlightedProjectWorklogDuration")
            Session.Add("HighlightedProjectWorklogDuration", e.Item.Cells(3).Text)

            Session.Remove("HighlightedProjectWorklogEntry")
            ' BindData HTML-encoded Comments before binding, so the cell holds encoded text;
            ' decoding gives back the stored entry.
            Session.Add("HighlightedProjectWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))

            Session.Remove("ProjectWorklogEntry")
            Session.Add("ProjectWorklogEntry", Server.HtmlDecode(e.Item.Cells(4).Text))

            Session.Remove("ProjectWorklogDuration")
            Session.Add("ProjectWorklogDuration", e.Item.Cells(3).Text)

            Session.Remove("ProjectWorklogDate")
            Session.Add("ProjectWorklogDate", e.Item.Cells(1).Text)

            ' The redirect ends this response, so the rest of the page lifecycle does not run.
            Response.Redirect("ProjectWorklog.aspx")
        End If

    End Sub
    Public Sub BindData()

        ' Errors are trapped only when Tracing is the string "False"; otherwise they propagate and
        ' stay visible.
        If Session("Tracing") = "False" Then
            ' A trapped error jumps to Err_Handler at the end of the method and silently skips
            ' everything after the failing line.
            On Error GoTo Err_Handler
        End If

        Dim Rs As New ADODB.Recordset
        Dim FirstRecord As Integer
        Dim LastRecord As Integer

        If Session("RecordLockProjectID") Is Nothing Then
            ' Without a locked project there is nothing to list, and the grid keeps whatever it
            ' last showed.
            Exit Sub
        End If
        Dim SearchCriteria As String

        ' The filter is built by plain string concatenation of the session project ID.
        SearchCriteria = "ProjectID = " & Session("RecordLockProjectID")
        Dim MaxRows
        MaxRows = Session("MaxRows")
        Dim WorklogOrder
        WorklogOrder = Session("WorklogOrder")

        'Compile the Project Worklog data in the Datagrid1
        Dim MyBiz
        MyBiz = CreateObject("EasyAccess.biz")
        ' The call passes the table, the columns ("*"), the filter, the row limit from MaxRows,
        ' and "WorkLogDate" followed by the session sort direction, plus the login type, login ID
        ' and session ID.
        Rs = MyBiz.EAGet("ProjectWorkLog", _
                          "*", _
                          SearchCriteria, _
                          MaxRows, _
                          "WorkLogDate " & WorklogOrder, _
                          Session("LoginType"), _
                          Session("LoginID"), _
                          Session.SessionID)
        Dim Recs
        Recs = Rs.RecordCount

        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
        Dim ds As New DataSet()

        ' This OleDbDataAdapter.Fill overload copies the ADO recordset into a "Results" table,
        ' which becomes Tables(0) and is the grid's data source.
        da.Fill(ds, Rs, "Results")
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then
            Rs.Close()
        End If

        ' HTML-encode Agent and Comments only when the column exists, holds strings and the value
        ' is not DBNull, because the bound columns write their text into the cells as is.
        For Each EncodeRow As DataRow In ds.Tables(0).Rows
            For Each EncodeField As String In New String() {"Agent", "Comments"}
                If ds.Tables(0).Columns.Contains(EncodeField) AndAlso _
                   ds.Tables(0).Columns(EncodeField).DataType Is GetType(String) AndAlso _
                   Not IsDBNull(EncodeRow(EncodeField)) Then
                    EncodeRow(EncodeField) = Server.HtmlEncode(CStr(EncodeRow(EncodeField)))
                End If
            Next
        Next

        ' BindData runs on every paging, delete and rebind, so the columns are cleared first;
        ' otherwise each call would add another set.
        DataGrid1.Columns.Clear()

        'Create Edit Worklog Button Column
        Dim mybuttonEW As New ButtonColumn
        ' Header captions are looked up in Application state under the session language followed
        ' by a fixed suffix such as " ID".
        mybuttonEW.HeaderText = Application(Session("Language") & " ID")
        mybuttonEW.DataTextField = "ProjectWorkLogID"
        ' This command name is the one DataGrid1_Click checks for.
        mybuttonEW.CommandName = "WorkLogDate_Click"
        mybuttonEW.ItemStyle.ForeColor = System.Drawing.Color.Blue
        mybuttonEW.ItemStyle.Width = Unit.Pixel(40)
        DataGrid1.Columns.Add(mybuttonEW)

        'Create Project ReProject Worklog Date Column
        Dim BoundColumn As New BoundColumn()
        BoundColumn.HeaderText = Application(Session("Language") & " Date")
        BoundColumn.DataField = "WorkLogDate"
        BoundColumn.ItemStyle.Width = Unit.Pixel(140)
        DataGrid1.Columns.Add(BoundColumn)

        'Create Worklog Agent Column
        Dim BoundColumn2 As New BoundColumn()
        BoundColumn2.HeaderText = Application(Session("Language") & " Agent")
        BoundColumn2.DataField = "Agent"
        DataGrid1.Columns.Add(BoundColumn2)

        'Create Project ReProject Worklog Duration Column
        Dim BoundColumn1 As New BoundColumn()
        BoundColumn1.HeaderText = Application(Session("Language") & " Duration")
        BoundColumn1.DataField = "HoursWorked"
        DataGrid1.Columns.Add(BoundColumn1)

        'Create Project ReProject Worklog Comments Column
        Dim BoundColumn3 As New BoundColumn()
        BoundColumn3.HeaderText = Application(Session("Language") & " Comments")
        BoundColumn3.DataField = "Comments"
        DataGrid1.Columns.Add(BoundColumn3)

        DataGrid1.DataSource = ds.Tables(0)

        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then

            'No Project have been selected by Searchcriteria
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the global search criteria string starts with "1=2", the label is left empty
            ' instead of showing the no-worklogs message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No worklogs for Project") & " " _
                    & Session("RecordLockProjectID")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

        Else
            'Project have been selected by Searchcriteria
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & _
                Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The numbering assumes ten rows per page; on page index 2 FirstRecord = 3*10-9 = 21,
            ' and with 4 rows shown LastRecord = 21+4-1 = 24.
            FirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            LastRecord = FirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & FirstRecord & "-" & LastRecord & " " & _
                Application(Session("Language") & " Of") & " " & Recs
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If


        ' These cleanup lines are skipped when an error jumps to Err_Handler.
        da.Dispose()
        MyBiz = Nothing

Err_Handler:

    End Sub

    Private Sub DeleteWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteWorklog.Click

        ' First step of the confirmation: the button becomes a prompt and disables itself until
        ' Yes or No is clicked.
        DeleteWorklog.Text = Application(Session("Language") & " Are you sure?")
        DeleteWorklog.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim ConfirmCode
        Dim Rs As New ADODB.Recordset

        Dim CheckPermissionsString
        ' Single quotes in the login ID are doubled before the permission lookup.
        CheckPermissionsString = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project")
        If CheckPermissionsString = False Then
            ' With no permission, a client-side VBScript MsgBox is written into ErrorMessage and
            ' nothing is deleted.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application(Session("Language") & " You do not have permission to Delete a Worklog.") & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ConfirmCode = WorklogID.Text

        Dim DeleteWorklogID As Long
        ' If WorklogID is not a valid number, TryParse leaves DeleteWorklogID at 0, so the filter
        ' becomes "ProjectWorklogID = 0".
        Long.TryParse(WorklogID.Text, DeleteWorklogID)

        Dim MyBiz
        MyBiz = CreateObject("EasyAccess.biz")
        ConfirmCode = MyBiz.EADelete("ProjectWorklog", _
                                      "ProjectWorklogID = " & DeleteWorklogID, _
                                       Session("LoginType"), _
                                       Session("LoginID"), _
                                       Session.SessionID)
        MyBiz = Nothing

        Session.Remove("RecordLockProjectWorklogID")

        DeleteWorklog.Enabled = False
        DeleteWorklog.Text = Application(Session("Language") & " Delete")

        Session.Remove("HighlightedProjectWorklogEntry")
        WorklogEntry.Text = ""
        Session.Remove("HighlightedProjectWorklogDate")
        WorklogDate.Text = ""
        Session.Remove("HighlightedProjectWorklogDuration")
        WorklogDuration.Text = ""
        Session.Remove("HighlightedProjectWorklog")
        WorklogID.Text = ""

        ' These lines assume each dropdown already has at least one item; an empty list raises an
        ' error that goes to Err_Handler when trapping is on.
        Rate.Items(0).Text = ""
        Rate.SelectedIndex = 0

        Resource.Items(0).Text = ""
        Resource.SelectedIndex = 0

        Tier3.Items(0).Text = ""
        Tier3.SelectedIndex = 0

        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        DeleteWorklog.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("ProjectWorklogSelectionPageIndex")
        Session.Remove("HighlightedProjectWorklog")
        ' Go back to the first page, because the deleted row may have been the last one on the
        ' current page.
        DataGrid1.CurrentPageIndex = 0

        'Populate Tier2 dropdown list
        If IsNothing(Tier1.Text) = False Then
            Dim SearchString As String
            SearchString = Replace(Tier1.Text, "'", "''")
            Tier2.Items.Clear()
            ' Tier2 starts with a blank item, then gets one item for each non-null Version
            ' returned for Tier1's text.
            Tier2.Items.Add(" ")
            'Populate the Project Tier2 DropDownlist control
            MyBiz = CreateObject("EasyAccess.biz")
            Rs = MyBiz.getVersionList("Project", _
                                       SearchString, _
                                       Session("LoginType"), _
                                       Session("LoginID"), _
                                       Session.SessionID)

            'First, see if Rs is empty
            If Not Rs.EOF Then
                'There are records. So, go to the first one!
                Rs.MoveFirst()
            End If

            Do While Not Rs.EOF

                If Not IsDBNull(Rs.Fields("Version").Value) Then
                    Tier2.Items.Add(Rs.Fields("Version").Value)
                End If


                Rs.MoveNext()
            Loop

            'Close the record set and connection.
            Rs.Close()
            MyBiz = Nothing

        End If

        Tier3.Items.Clear()
        Tier3.Items.Add("")

        Tier4.Items.Clear()
        Tier4.Items.Add("")

        Session.Remove("RecordLockProjectWorklogID")
        ClearDirtyData()
        ' Rebind so the grid shows page 1 without the deleted worklog.
        BindData()

        'Reset AddWorklog button and remove any asterisks
        AddWorklog.Text = Application(Session("Language") & " Save")
        AddWorklog.Visible = True
        AddWorklog.Enabled = True

Err_Handler:

    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        ' Cancelling the delete undoes DeleteWorklog_Click: the label goes back to Delete and Yes
        ' and No are disabled.
        DeleteWorklog.Text = Application(Session("Language") & " Delete")
        DeleteWorklog.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub ClearWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearWorklog.Click

        Clear_Worklog()


    End Sub

End Class
