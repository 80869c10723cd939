' Drives a report selection page: picking a module fills the report drop-down, picking a report
' enables only the parameter inputs named in that report's stored parameter list, and a paged grid
' lists every report. Data comes from a business COM object's EAGet call as ADO recordsets; the
' grid path converts its recordset into a DataSet through an OLE DB adapter before binding.
' Session keys carry state across requests: the grid page, the highlighted row index, the selected
' report key and per-parameter values, which several handlers remove whenever the selection
' changes. Clear_Click and the grid's row command redirect back to ReportSelection.aspx, so the
' following request runs with those keys already updated. The handlers that use an error label
' jump to it only when Session("Tracing") equals "False"; otherwise runtime errors surface
' normally.
Partial Public Class ReportSelection
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the report drop-down for the chosen module, resets stored report parameters and
    ''' rebinds the grid.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        ' The errorhandler label sits just before End Sub, so with tracing off any runtime error
        ' ends the method without finishing the remaining steps; with any other Tracing value the
        ' error propagates.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim bizObject As Object
        Dim sqlAssets As String
        Dim adoAssetRS As New ADODB.Recordset


        ' The single-space entry is the blank placeholder added first to each drop-down, so
        ' choosing it leaves the report list as it was but still clears the session values and
        ' rebinds below.
        If Not EAModule.SelectedItem.Text = " " Then
            ReportList.Items.Clear()
            ' The blank entry goes back first so index 0 always means no report chosen.
            ReportList.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            ' Filters on the module name with embedded single quotes doubled so the name stays
            ' inside the SQL literal, e.g. Asset's becomes Asset''s; results come back ordered by
            ' ReportName and capped at 9999 rows.
            adoAssetRS = bizObject.EAGet("Report", "ReportName", "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 9999, "ReportName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no reports for the module the method returns here, skipping the session
            ' removals and BindData, and the drop-down keeps only the blank entry.
            If adoAssetRS.EOF Then
                adoAssetRS.Close()
                bizObject = Nothing
                Exit Sub
            Else
                adoAssetRS.MoveFirst()
            End If
            ' Each row's ReportName becomes one list item in the order returned, so the list is
            ' already alphabetical.
            Do Until adoAssetRS.EOF = True
                ReportList.Items.Add(adoAssetRS.Fields("ReportName").Value)
                adoAssetRS.MoveNext()
            Loop
            adoAssetRS.Close()
            bizObject = Nothing

            ' Resets the selection to the blank placeholder so no report is preselected after the
            ' module changes.
            ReportList.SelectedIndex = 0

        End If

        ' Drops stored parameter values and the highlighted row index so the next render does not
        ' show ones tied to the previous module; this list is shorter than the one in Clear_Click
        ' and leaves tier, problem, task and project keys in place.
        Session.Remove("ReportStartDate")
        Session.Remove("ReportEndDate")
        Session.Remove("ReportAssetID")
        Session.Remove("ReportComponent")
        Session.Remove("ReportContactID")
        Session.Remove("ReportCompanyID")
        Session.Remove("ReportAgentID")
        Session.Remove("ReportGroupID")
        Session.Remove("ReportPriority")
        Session.Remove("ReportStatus")
        Session.Remove("ReportChangeID")
        Session.Remove("ReportAssetLocation")
        Session.Remove("HighlightedSelectedReportID")

        ' BindData does not filter by module, so the grid still shows every report after this
        ' call.
        BindData()
        Exit Sub
errorhandler:
    End Sub

    ''' <summary>
    ''' Navigation only; none of the page's session keys are touched before leaving.
    ''' </summary>
    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        Response.Redirect("Contact.aspx")

    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Returns the page to its initial state: reloads modules, empties the report list, disables
    ''' every parameter input, removes all report session keys and reloads the page.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim x As Object
        Dim adoServiceTargetRS As New ADODB.Recordset

        EAModule.Items.Clear()
        EAModule.Items.Add(" ")
        x = CreateObject("EasyAccess.biz")
        ' Loads only modules whose Status is 'Licensed', at most 100, sorted by name.
        adoServiceTargetRS = x.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is only valid on a non-empty recordset; on an empty one the loop below runs
        ' zero times.
        If Not adoServiceTargetRS.EOF Then
            adoServiceTargetRS.MoveFirst()
        End If
        Do Until adoServiceTargetRS.EOF = True
            EAModule.Items.Add(adoServiceTargetRS.Fields("EAModule").Value)
            adoServiceTargetRS.MoveNext()
        Loop
        adoServiceTargetRS.Close()
        x = Nothing

        ' Appended after the loop, so Administration is always the last entry, even when no
        ' licensed module was returned.
        EAModule.Items.Add("Administration")

        ReportList.Items.Clear()
        ReportList.Items.Add(" ")

        ReportEndDate.Text = ""

        ReportStartDate.Text = ""

        ' Every parameter input is disabled here; ReportList_SelectedIndexChanged only ever
        ' enables them, so this is the step that turns them off again.
        ReportAssetID.Enabled = False
        ReportAssetIDLabel.Enabled = False

        ReportCompanyID.Enabled = False
        ReportCompanyIDLabel.Enabled = False

        ReportContactID.Enabled = False
        ReportContactIDLabel.Enabled = False

        ReportStartDate.Enabled = False
        ReportStartDateLabel.Enabled = False

        ReportEndDate.Enabled = False
        ReportEndDateLabel.Enabled = False

        ReportComponentID.Enabled = False
        ReportComponentIDLabel.Enabled = False

        ReportAgentID.Enabled = False
        ReportAgentIDLabel.Enabled = False

        ReportGroupID.Enabled = False
        ReportGroupIDLabel.Enabled = False

        ReportPriority.Enabled = False

        ReportStatus.Enabled = False

        ReportTier1.Enabled = False

        ReportTier2.Enabled = False

        ReportTier3.Enabled = False

        ReportTier4.Enabled = False

        ReportProblemID.Enabled = False

        ReportKnownErrorID.Enabled = False

        ReportProjectName.Enabled = False

        ReportProjectItem.Enabled = False

        ReportChangeID.Enabled = False

        ReportTaskID.Enabled = False

        ReportImplementorGroup.Enabled = False

        ReportImplementor.Enabled = False

        Location.Enabled = False
        ReportLocationLabel.Enabled = False

        ReportProjectOwner.Enabled = False

        ' Removes the record key and highlight as well as all 24 parameter keys set by report
        ' selection.
        Session.Remove("RecordLockSelectedReportID")
        Session.Remove("HighlightedSelectedReportID")
        Session.Remove("ReportStartDate")
        Session.Remove("ReportEndDate")
        Session.Remove("ReportAssetID")
        Session.Remove("ReportComponent")
        Session.Remove("ReportContactID")
        Session.Remove("ReportCompanyID")
        Session.Remove("ReportAgentID")
        Session.Remove("ReportGroupID")
        Session.Remove("ReportStatus")
        Session.Remove("ReportPriority")
        Session.Remove("ReportTier1")
        Session.Remove("ReportTier2")
        Session.Remove("ReportTier3")
        Session.Remove("ReportTier4")
        Session.Remove("ReportProblemID")
        Session.Remove("ReportKnownErrorID")
        Session.Remove("ReportChangeID")
        Session.Remove("ReportTaskID")
        Session.Remove("ReportProjectName")
        Session.Remove("ReportProjectItem")
        Session.Remove("ReportImplementorGroup")
        Session.Remove("ReportImplementor")
        Session.Remove("ReportAssetLocation")
        Session.Remove("ReportProjectOwner")

        ' Reloading the page makes the next request start from the emptied session keys.
        Response.Redirect("ReportSelection.aspx")

errorhandler:
    End Sub
    ''' <summary>
    ''' Stores the new zero-based page in session and rebinds the grid to show it.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ReportSelectionPageIndex")
        Session.Add("ReportSelectionPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight key holds a page-relative row index, so keeping it after a page change
        ' would mark a different report on the new page.
        Session.Remove("HighlightedSelectedReportID")
        BindData()

    End Sub
    ''' <summary>
    ''' Handles the grid's row commands; only the ReportID button column built in BindData uses the
    ''' command name checked here.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "ReportID_Click" Then
            Dim tmpdatakey As String
            ' DataKeys is indexed by the row's position on the current page, giving the key of the
            ' clicked report.
            tmpdatakey = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedSelectedReportID")
            ' Stores the page-relative index for highlighting and, below, the key for record
            ' locking and the current page, so the reloaded page can show the same row on the same
            ' page.
            Session.Add("HighlightedSelectedReportID", e.Item.ItemIndex)
            Session.Remove("RecordLockSelectedReportID")
            Session.Add("RecordLockSelectedReportID", tmpdatakey)
            Session.Remove("ReportSelectionPageIndex")
            Session.Add("ReportSelectionPageIndex", DataGrid1.CurrentPageIndex)

            ' Clears every parameter value so the newly chosen report starts without values from
            ' an earlier one.
            Session.Remove("ReportStartDate")
            Session.Remove("ReportEndDate")
            Session.Remove("ReportAssetID")
            Session.Remove("ReportComponent")
            Session.Remove("ReportContactID")
            Session.Remove("ReportCompanyID")
            Session.Remove("ReportAgentID")
            Session.Remove("ReportGroupID")
            Session.Remove("ReportStatus")
            Session.Remove("ReportPriority")
            Session.Remove("ReportTier1")
            Session.Remove("ReportTier2")
            Session.Remove("ReportTier3")
            Session.Remove("ReportTier4")
            Session.Remove("ReportProblemID")
            Session.Remove("ReportKnownErrorID")
            Session.Remove("ReportChangeID")
            Session.Remove("ReportTaskID")
            Session.Remove("ReportProjectName")
            Session.Remove("ReportProjectItem")
            Session.Remove("ReportImplementorGroup")
            Session.Remove("ReportImplementor")
            Session.Remove("ReportAssetLocation")
            Session.Remove("ReportProjectOwner")

            Response.Redirect("ReportSelection.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Fetches all reports, converts the ADO recordset to a DataTable, rebuilds the grid columns
    ''' and binds, then sets the page and count labels.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim sqlReports As String
        ' 1=1 is always true, so the filter selects every Report row, capped at 99999 and ordered
        ' by module.
        sqlReports = "1=1"

        Dim adoServiceTargetRS As New ADODB.Recordset
        Dim vItems As Object
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        adoServiceTargetRS = bizObject.EAGet("Report", "*", sqlReports, 99999, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The recordset's total row count, used as the "of N" figure since the grid only holds one
        ' page.
        vItems = adoServiceTargetRS.RecordCount

        Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As New System.Data.DataSet
        ' This Fill overload reads the ADO recordset into a table named Results, which becomes
        ' Tables(0) below.
        objDataAdapter.Fill(objDataSet, adoServiceTargetRS, "Results")

        ' Columns are added in code on every call, so clearing first keeps them from being
        ' duplicated on each rebind.
        DataGrid1.Columns.Clear()

        Dim objBoundColumn As System.Web.UI.WebControls.BoundColumn
        Dim objBoundColumn0 As System.Web.UI.WebControls.BoundColumn
        Dim objBoundColumn1 As System.Web.UI.WebControls.BoundColumn
        Dim objBoundColumn2 As System.Web.UI.WebControls.BoundColumn

        'column(0)
        Dim objButtonColumn2 As System.Web.UI.WebControls.ButtonColumn
        objButtonColumn2 = New System.Web.UI.WebControls.ButtonColumn
        objButtonColumn2.HeaderText = "ReportID"
        objButtonColumn2.DataTextField = "ReportID"
        ' This command name is what DataGrid1_Click tests to recognise a click on a report ID.
        objButtonColumn2.CommandName = "ReportID_Click"
        objButtonColumn2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(objButtonColumn2)

        objBoundColumn = New System.Web.UI.WebControls.BoundColumn
        objBoundColumn.HeaderText = "Report Name"
        objBoundColumn.DataField = "ReportName"
        DataGrid1.Columns.Add(objBoundColumn)

        objBoundColumn0 = New System.Web.UI.WebControls.BoundColumn
        objBoundColumn0.HeaderText = "Module"
        objBoundColumn0.DataField = "EAModule"
        DataGrid1.Columns.Add(objBoundColumn0)

        objBoundColumn1 = New System.Web.UI.WebControls.BoundColumn
        objBoundColumn1.HeaderText = "Comment"
        objBoundColumn1.DataField = "ReportComment"
        DataGrid1.Columns.Add(objBoundColumn1)

        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()

        ' No rows bound: both the grid and page label are hidden and only the count label reports
        ' the outcome.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the session search string begins with 1=2 the label is left blank instead of
            ' showing the no-results message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Reports found."
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so page index 0 shows as Viewing Page 1.
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim intLow As Integer
            ' Assumes 20 rows per page; with page index 2 the first row number is 3*20-19 = 41,
            ' and the figure is off if the grid's page size differs.
            intLow = (CInt(DataGrid1.CurrentPageIndex) + 1) * 20 - 19
            Dim intHigh As Integer
            ' With 7 rows on that page the last row number is 41+7-1 = 47, giving Displaying
            ' 41-47.
            intHigh = intLow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & intLow & "-" & intHigh & " of " & vItems & " Reports Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If

        objDataAdapter.Dispose()

        bizObject = Nothing
errorhandler:
    End Sub

    ''' <summary>
    ''' Looks up the chosen report and enables the input and label for each parameter name found in
    ''' its ReportParameters text.
    ''' </summary>
    Private Sub ReportList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim bizObject As Object
        Dim adoReportRS As New ADODB.Recordset
        Dim sqlParams As String
        Dim intPos As Integer

        If Not IsNothing(ReportList.SelectedItem) Then
            ' Blank or space-only text is the placeholder entry, so no lookup is made.
            If Not Trim(ReportList.SelectedItem.Text) = "" Then
                bizObject = CreateObject("EasyAccess.biz")
                ' Requires both report name and module to match, with quotes doubled as in the
                ' module query, and asks for at most one row.
                adoReportRS = bizObject.EAGet("Report", "*", "ReportName = '" & Replace(ReportList.SelectedItem.Text, "'", "''") & "' And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 1, "ReportName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If adoReportRS.EOF Then
                    adoReportRS.Close()
                    bizObject = Nothing
                    ' Sends a client-side VBScript message box through the ErrorMessage label,
                    ' titled with Session("MsgBoxTitle").
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The report could not be found. Please contact your .Biz Administrator.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                Else
                    ' A null parameter list leaves every input as it is; the recordset is still
                    ' closed below.
                    If Not IsDBNull(adoReportRS.Fields("ReportParameters").Value) Then
                        sqlParams = adoReportRS.Fields("ReportParameters").Value
                        ' Matching is a plain substring search, so the parameter names may appear
                        ' in any order or separator; inputs are only enabled here, never disabled,
                        ' so ones enabled for an earlier report stay enabled until Clear_Click.
                        intPos = InStr(sqlParams, "ReportStartDate")
                        If intPos > 0 Then
                            ReportStartDate.Enabled = True
                            ReportStartDateLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportEndDate")
                        If intPos > 0 Then
                            ReportEndDate.Enabled = True
                            ReportEndDateLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportAssetID")
                        If intPos > 0 Then
                            ReportAssetID.Enabled = True
                            ReportAssetIDLabel.Enabled = True
                        End If
                        ' The parameter name ReportComponent enables the ReportComponentID input
                        ' and label.
                        intPos = InStr(sqlParams, "ReportComponent")
                        If intPos > 0 Then
                            ReportComponentID.Enabled = True
                            ReportComponentIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportContactID")
                        If intPos > 0 Then
                            ReportContactID.Enabled = True
                            ReportContactIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportCompanyID")
                        If intPos > 0 Then
                            ReportCompanyID.Enabled = True
                            ReportCompanyIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportAgentID")
                        If intPos > 0 Then
                            ReportAgentID.Enabled = True
                            ReportAgentIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportGroupID")
                        If intPos > 0 Then
                            ReportGroupID.Enabled = True
                            ReportGroupIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportPriority")
                        If intPos > 0 Then
                            ReportPriority.Enabled = True
                            ReportPriorityLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportStatus")
                        If intPos > 0 Then
                            ReportStatus.Enabled = True
                            ReportStatusLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportTier1")
                        If intPos > 0 Then
                            ReportTier1.Enabled = True
                            ReportTier1Label.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportTier2")
                        If intPos > 0 Then
                            ReportTier2.Enabled = True
                            ReportTier2Label.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportTier3")
                        If intPos > 0 Then
                            ReportTier3.Enabled = True
                            ReportTier3Label.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportTier4")
                        If intPos > 0 Then
                            ReportTier4.Enabled = True
                            ReportTier4Label.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportProblemID")
                        If intPos > 0 Then
                            ReportProblemID.Enabled = True
                            ReportProblemIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportKnownErrorID")
                        If intPos > 0 Then
                            ReportKnownErrorID.Enabled = True
                            ReportKnownErrorIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportProjectName")
                        If intPos > 0 Then
                            ReportProjectName.Enabled = True
                            ReportProjectNameLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportProjectItem")
                        If intPos > 0 Then
                            ReportProjectItem.Enabled = True
                            ReportProjectItemLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportChangeID")
                        If intPos > 0 Then
                            ReportChangeID.Enabled = True
                            ReportChangeIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportTaskID")
                        If intPos > 0 Then
                            ReportTaskID.Enabled = True
                            ReportTaskIDLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportImplementorGroup")
                        If intPos > 0 Then
                            ReportImplementorGroup.Enabled = True
                            ReportImplementorGroupLabel.Enabled = True
                        End If
                        ' ReportImplementorGroup is removed before matching, so it alone does not
                        ' enable the implementor input.
                        intPos = InStr(Replace(sqlParams, "ReportImplementorGroup", ""), "ReportImplementor")
                        ' For example ReportImplementorGroup,ReportImplementor becomes
                        ' ,ReportImplementor, found at position 2 and enabled, while
                        ' ReportImplementorGroup alone becomes empty and gives 0.
                        If intPos > 0 Then
                            ReportImplementor.Enabled = True
                            ReportImplementorLabel.Enabled = True
                        End If
                        ' The ReportAssetLocation parameter enables the control named Location
                        ' together with ReportLocationLabel.
                        intPos = InStr(sqlParams, "ReportAssetLocation")
                        If intPos > 0 Then
                            Location.Enabled = True
                            ReportLocationLabel.Enabled = True
                        End If
                        intPos = InStr(sqlParams, "ReportProjectOwner")
                        If intPos > 0 Then
                            ReportProjectOwner.Enabled = True
                            ReportProjectOwnerLabel.Enabled = True
                        End If
                    End If
                End If
                ' Reached only after a row was found; the not-found path closed its recordset
                ' before returning.
                adoReportRS.Close()
                bizObject = Nothing
            End If
        End If
errorhandler:
    End Sub


    ''' <summary>
    ''' Navigation only; session state is left unchanged.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
