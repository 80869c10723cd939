Imports System.Web.UI.WebControls

Partial Public Class RequisitionSearch
    Inherits System.Web.UI.Page

    Sub BindData()
        On Error GoTo EH

        ' The timing line is written only when Tracing holds anything other than the exact text
        ' "False".
        If Session("Tracing") = "False" Then
        Else
            Dim StartTime As Double = GetTickCount()
            Response.Write("Entered Search page BindData at: " & CStr(Date.Now()) & "<br>")
        End If

        Dim i As Integer
        Dim objDataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As DataSet

        Dim Start, Finish As Integer

        Dim oRs As New ADODB.Recordset
        Dim SearchCriteriaString As String
        Dim RecordCount, MaxRows, bizObject As Object

        SearchCriteriaString = Session("gbl_RequisitionSearchCriteriaString")
        MaxRows = Session("MaxRows")

        If IsNothing(Session("RequisitionSearchSortOrder")) Then
            Session.Add("RequisitionSearchSortOrder", "Desc")
        End If

        If IsNothing(Session("RequisitionSearchSortColumn")) Then
            Session.Add("RequisitionSearchSortColumn", "RequisitionID")
        End If

        If IsNothing(Session("RequisitionSearchSortColumnNumber")) Then
            Session.Add("RequisitionSearchSortColumnNumber", 0)
        End If

        ' Non-admin agents, local or directory, without the "Global View" permission on "Incident"
        ' only see three kinds of rows: rows assigned to them, rows with neither a person nor a
        ' group assigned, and rows assigned to a group they belong to. The saved criteria is
        ' wrapped in parentheses so an OR inside it cannot escape the added AND.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False And CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Incident") = False Then
            SearchCriteriaString = "(" & SearchCriteriaString & ") and ((AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "') or ((AssignedToGroup = '' or AssignedToGroup is Null) and (AssignedTo = '' or AssignedTo is Null)) or (AssignedToGroup in (select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))"
        End If

        ' Appended after any narrowing, so rows with an ID of zero or less are never listed.
        SearchCriteriaString = SearchCriteriaString & " And RequisitionID > 0"

        On Error GoTo EH2

        bizObject = CreateObject("EasyAccess.biz")
        ' The query takes its sort clause from the session pair, for example "RequisitionID Desc".
        ' Contact joins first and last name with a space, and Summary is cut to 512 characters.
        oRs = bizObject.EAGet("Requisition", "RequisitionID, CompanyName, FirstName + ' ' + LastName as Contact, Status, Priority, CreateDate, ContactPhone, AssignedTo, Left(Cast(Summary as varchar(512)), 512)  as Summary", SearchCriteriaString, MaxRows, Session("RequisitionSearchSortColumn") & " " & Session("RequisitionSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        RecordCount = oRs.RecordCount
        objDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        objDataSet = New DataSet()

        'Data the Adapter with the recordset
        objDataAdapter.Fill(objDataSet, oRs, "Results")
        DataGrid1.Columns.Clear() 'Empty the DataGrid Columns collection
        Dim interactColumn As New ButtonColumn
        ' Each header is looked up in Application state under the session language followed by the
        ' label text.
        interactColumn.HeaderText = Application(Session("Language") & " ID")
        interactColumn.DataTextField = "RequisitionID"
        ' Clicking an ID raises the grid's item command under this command name.
        interactColumn.CommandName = "IncidentID_Click"
        interactColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        ' Each SortExpression is the name handed to the grid's sort event for that column.
        interactColumn.SortExpression = "RequisitionID"
        DataGrid1.Columns.Add(interactColumn) 'Add interact column


        '----------------------------------------------
        'CompanyName
        '----------------------------------------------
        Dim CompanyColumn As New BoundColumn
        CompanyColumn.HeaderText = Application(Session("Language") & " Company")
        CompanyColumn.DataField = "CompanyName"
        CompanyColumn.SortExpression = "CompanyName"
        DataGrid1.Columns.Add(CompanyColumn) 'Add CompanyName


        Dim ContactColumn As New BoundColumn
        ContactColumn.HeaderText = Application(Session("Language") & " Contact")
        ContactColumn.DataField = "Contact"
        ContactColumn.SortExpression = "Contact"
        DataGrid1.Columns.Add(ContactColumn) 'Add Contact

        ''----------------------------------------------
        ''Status
        ''----------------------------------------------
        Dim StatusColumn As New BoundColumn
        StatusColumn.HeaderText = Application(Session("Language") & " Status")
        StatusColumn.DataField = "Status"
        StatusColumn.SortExpression = "Status"
        DataGrid1.Columns.Add(StatusColumn) 'Add Status

        ''----------------------------------------------
        'Priority
        '----------------------------------------------
        Dim PriorityColumn As New BoundColumn
        PriorityColumn.HeaderText = Application(Session("Language") & " Priority")
        PriorityColumn.DataField = "Priority"
        PriorityColumn.SortExpression = "Priority"
        DataGrid1.Columns.Add(PriorityColumn) 'Add Priority

        ''----------------------------------------------
        'CreateDate
        '----------------------------------------------
        Dim CreateDateColumn As New BoundColumn
        CreateDateColumn.HeaderText = Application(Session("Language") & " Create Date")
        CreateDateColumn.DataField = "CreateDate"
        CreateDateColumn.SortExpression = "CreateDate"
        DataGrid1.Columns.Add(CreateDateColumn) 'Add CreateDate

        ''----------------------------------------------
        'ContactPhone
        '----------------------------------------------
        Dim ContactPhoneColumn As New BoundColumn
        ContactPhoneColumn.HeaderText = Application(Session("Language") & " Phone")
        ContactPhoneColumn.DataField = "ContactPhone"
        ContactPhoneColumn.SortExpression = "ContactPhone"
        DataGrid1.Columns.Add(ContactPhoneColumn) 'Add ContactPhone

        ''----------------------------------------------
        'AssignedTo
        '----------------------------------------------
        Dim AssignedToColumn As New BoundColumn
        AssignedToColumn.HeaderText = Application(Session("Language") & " Assigned To")
        AssignedToColumn.DataField = "AssignedTo"
        AssignedToColumn.SortExpression = "AssignedTo"
        DataGrid1.Columns.Add(AssignedToColumn) 'Add AssignedTo

        ''----------------------------------------------
        'Summary
        '----------------------------------------------
        Dim SummaryColumn As New BoundColumn
        SummaryColumn.HeaderText = Application(Session("Language") & " Summary")
        SummaryColumn.DataField = "Summary"
        SummaryColumn.SortExpression = "Summary"
        DataGrid1.Columns.Add(SummaryColumn) 'Add Summary

        ''----------------------------------------------

        DataGrid1.DataSource = objDataSet.Tables(0)

        ' The saved page is applied before DataBind. An index past the last page makes DataBind
        ' raise an error, which lands in EH2.
        If IsNothing(Session("RequisitionSearchDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = Session("RequisitionSearchDatagridPage")
        End If

        DataGrid1.DataBind()


        ' Items holds only the rows of the current page, not the whole result.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False

            DataGrid1.Visible = False
            ' Criteria beginning with "1=2" match nothing, so the "not found" message is
            ' suppressed for that case. The test reads the saved criteria, not the narrowed
            ' string.
            If Left(Session("gbl_RequisitionSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Requisitions found that meet this criteria")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so the first page shows as "1 of N".
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            DataGrid1.Visible = True
            ' The range assumes 20 rows per page. For example, page index 2 gives (3*20)-19 = 41.
            ' A full page then ends at 60, and a last page holding 7 rows ends at 47.
            Start = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Finish = Start + (DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & Start & " - " & Finish & " " & Application(Session("Language") & " of") & " " & RecordCount & " " & Application(Session("Language") & " Requisitions Found")
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        objDataAdapter.Dispose()
        bizObject = Nothing

        ' The saved column number must stay within 0 to 8, or the lookup raises an error into EH2.
        DataGrid1.Columns(Session("RequisitionSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session("RequisitionSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

        ' The checks run in order, so later ones override earlier ones. A priority "1" row that is
        ' Closed ends grey and not bold. An Open priority "1" row turns green overall, but its ID
        ' and Priority cells stay red, because cell colours take precedence over the row colour.
        For i = 0 To DataGrid1.Items.Count - 1
            If DataGrid1.Items(i).Cells(4).Text = "1" Then
                DataGrid1.Items(i).Cells(0).ForeColor = System.Drawing.Color.Red
                DataGrid1.Items(i).Cells(4).ForeColor = System.Drawing.Color.Red
                DataGrid1.Items(i).Cells(4).Font.Bold = True
            End If

            ' Status text is compared with the localized words, so it only matches when the stored
            ' status uses the same wording as the session language.
            If DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Closed") Or DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Cancelled") Or DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Completed") Then
                DataGrid1.Items(i).ForeColor = System.Drawing.Color.DimGray
                DataGrid1.Items(i).Cells(0).ForeColor = System.Drawing.Color.DimGray
                DataGrid1.Items(i).Cells(4).ForeColor = System.Drawing.Color.DimGray
                DataGrid1.Items(i).Cells(4).Font.Bold = False
            End If

            If DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Open") Or DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " New") Then
                DataGrid1.Items(i).ForeColor = System.Drawing.Color.DarkGreen
            End If
        Next

EH:
        Exit Sub

EH2:
        ' After printing the description, control runs on to End Sub. The grid is left in whatever
        ' state it had reached when the error occurred.
        Response.Write(Err.Description)
    End Sub

    ''' <summary>
    ''' Copies each search control's current value into session under a fixed key and sets GoneOut
    ''' to "True". Each key is removed before it is added.
    ''' </summary>
    Sub GoneOut()
        On Error GoTo EH
        If Session("Tracing") = "False" Then
        Else
            Dim StartTime As Double = GetTickCount()
            Response.Write("When you clicked Details, went out to Get Requisition Details. Remember these search settings at: " & CStr(Date.Now()) & "<br>")
        End If

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")

        Session.Remove("IncidentId")
        Session.Add("IncidentID", IncidentID.Text)

        Session.Remove("Priority")
        ' A dropdown with no selection has no SelectedItem, so the error jumps to EH. Every value
        ' after that point is then left unsaved.
        Session.Add("Priority", Priority.SelectedItem.Value)

        Session.Remove("AssignedTo")
        Session.Add("AssignedTo", AssignedTo.SelectedItem.Value)

        Session.Remove("Company")
        Session.Add("Company", CompanyDropDown.SelectedItem.Value)

        Session.Remove("Contact")
        Session.Add("Contact", ContactName.SelectedItem.Value)

        Session.Remove("AssignToGroup")
        Session.Add("AssignToGroup", AssignToGroup.SelectedItem.Value)

        Session.Remove("Status")
        Session.Add("Status", Statusdropdownlist.SelectedItem.Value)

        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)

        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)

        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)

        Session.Remove("SortBy")
        ' SortBy and SortOrder are stored as list positions, not as values.
        Session.Add("SortBy", SortBy.SelectedIndex)

        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)

        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)

        Session.Remove("PageNum")
        ' The grid page is kept under PageNum, which is a different key from the
        ' RequisitionSearchDatagridPage key that BindData reads.
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)

        Session.Remove("PreSavedCriteria")
        Session.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)

        Exit Sub

EH:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo EH

        If Session("Tracing") = "False" Then
        Else
            Dim StartTime As Double = GetTickCount()
            Response.Write("Entered Logout_Click at: " & CStr(Date.Now()) & "<br>")
        End If

        ' The session is dropped before the redirect, so Login.aspx starts without any of the
        ' search or login values.
        Session.Abandon()

        Response.Redirect("Login.aspx")

        Exit Sub

EH:
    End Sub

End Class
