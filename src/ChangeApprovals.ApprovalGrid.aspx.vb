Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.Security

Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the approval grid for the change held in Session("RecordLockChangeID"). It fetches
    ''' that change's approval rows, recreates the columns, restores the saved page, binds the data,
    ''' then sets the page and count labels. Columns are cleared and re-added on every call, so
    ''' repeated binds do not duplicate them.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim RecordLockChangeID
        RecordLockChangeID = Session("RecordLockChangeID")
        ' With no change locked in the session, the method returns before touching the grid or
        ' labels.
        If IsNothing(RecordLockChangeID) Then
            Exit Sub
        End If

        Dim MyDataSet As DataSet = New DataSet()
        Dim bizObject = CreateObject("BizClass.NET")
        ' The change ID is placed in the filter without quotes, as a number. Rows come back in
        ' Sequence order, at most 999 of them.
        MyDataSet = bizObject.EAGet("Approval", "*", "EAModuleID= " & RecordLockChangeID & " And EAModule = 'Change'", 999, "Sequence Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim NumRecords
        NumRecords = MyDataSet.Tables(0).Rows.Count  ' Get number of records found for display on page.
        DataGrid1.Columns.Clear()

        Dim Column0B As ButtonColumn  ' This generates a column with ASP controls in it.
        Column0B = New ButtonColumn
        ' Each header is read from Application state under a key made of the session language, a
        ' space and the label text.
        Column0B.HeaderText = Application(Session("Language") & " ID")
        Column0B.DataTextField = "ApprovalID"
        ' When an ID is clicked, the grid's item command carries this CommandName, so a handler
        ' can tell these clicks apart.
        Column0B.CommandName = "ApprovalID_Click"
        Column0B.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Column0B)

        Dim Column1 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column1 = New BoundColumn
        Column1.HeaderText = Application(Session("Language") & " Sequence")
        Column1.DataField = "Sequence"
        DataGrid1.Columns.Add(Column1)

        Dim Column8 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column8 = New BoundColumn
        Column8.HeaderText = Application(Session("Language") & " Description")
        Column8.DataField = "Comments"
        DataGrid1.Columns.Add(Column8)

        Dim Column11 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column11 = New BoundColumn
        Column11.HeaderText = Application(Session("Language") & " Approval Type")
        Column11.DataField = "ApprovalType"
        DataGrid1.Columns.Add(Column11)

        Dim Column2 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column2 = New BoundColumn
        Column2.HeaderText = Application(Session("Language") & " Approval Status")
        Column2.DataField = "Status"
        DataGrid1.Columns.Add(Column2)

        Dim Column7 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column7 = New BoundColumn
        Column7.HeaderText = Application(Session("Language") & " Deadline")
        Column7.DataField = "ApprovalDeadline"
        DataGrid1.Columns.Add(Column7)

        Dim Column4 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column4 = New BoundColumn
        Column4.HeaderText = Application(Session("Language") & " Decided By")
        Column4.DataField = "DecidedBy"
        DataGrid1.Columns.Add(Column4)

        Dim Column5 As BoundColumn  ' This generates a datafield bound column.  DataFields are case-sensitive.
        Column5 = New BoundColumn
        Column5.HeaderText = Application(Session("Language") & " Decision Date")
        Column5.DataField = "DecisionDate"
        DataGrid1.Columns.Add(Column5)

        If Not IsNothing(Session("ChangeApprovalsPageIndex")) Then
            ' Restores the page the user last viewed on this grid.
            DataGrid1.CurrentPageIndex = Session("ChangeApprovalsPageIndex")
        End If
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(NumRecords) Then
            ' For example, 25 rows with PageSize 10 give (25 - 1) \ 10 = 2, the third page. Zero
            ' rows give 0.
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(NumRecords) - 1) \ DataGrid1.PageSize)
        End If
        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' Saved search criteria that start with "1=2" match no rows, so an empty grid then
            ' shows no message. Otherwise the "no approvals" text is shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Approvals for this Change Request")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so 1 is added for display.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            Dim ThisPageFirstRecord As Integer
            Dim ThisPageLastRecord As Integer
            ' The range arithmetic assumes ten rows per page. For example, page index 2 gives 3 *
            ' 10 - 9 = 21, and 5 rows on that page make the last record 25.
            ThisPageFirstRecord = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            ThisPageLastRecord = ThisPageFirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & ThisPageFirstRecord & "-" & ThisPageLastRecord & " " & Application(Session("Language") & " Of") & " " & NumRecords
            NumFoundLabel.ForeColor = Color.White
        End If

        MyDataSet.Dispose()
        bizObject = Nothing
        Exit Sub
' A handled error is logged, the grid and page label are hidden, and a fixed message replaces the
' count.
ErrorHandler:
        Call LogError("Biz.ChangeApprovals.BindData", Err.Description, Err.Number)
        DataGrid1.Visible = False
        PageLabel1.Visible = False
        NumFoundLabel.Text = "Unable to load approvals."
        NumFoundLabel.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Marks the signed-in user as the decider of the approval whose ID is in DBID. It stamps the
    ''' modified and decision fields with the current time through EAUpdate, then shows that time in
    ''' DecisionDate.
    ''' </summary>
    Private Sub Approve_Click(sender As System.Object, e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' This runs before the ID check, so the approver label changes even when nothing is saved.
        ActualApprover.Text = Session("LoginID")

        Dim EAField(255)
        Dim EAIssue As String
        Dim MyRecordset As ADODB.Recordset = New ADODB.Recordset
        Dim EAID ' var to pass criteria for records to get.
        Dim EAType ' var to pass criteria for records to get.
        Dim EAReturn
        Dim EADate As String ' var for System Date and Time.
        EADate = ""
        Dim dtNow As Date = Date.Now
        ' Date and time parts are not zero-padded. For example, month 3 and day 7 give "-3-7", and
        ' 9:05:03 gives "9:5:3".
        EADate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        ' Each EAField entry is a complete "column = 'value'" assignment, and quotes in the login
        ' ID are doubled. Only entries 0 to 3 are filled.
        EAField(0) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        EAField(1) = "LastModifiedDate = '" & Trim(EADate) & "'"
        EAField(2) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        EAField(3) = "DecisionDate = '" & Trim(EADate) & "'"
        EAIssue = Session("LoginID")
        ' A non-numeric ID ends the click without saving, so the unquoted ID in the criteria below
        ' is always numeric.
        If Not IsNumeric(DBID.Text) Then
            Exit Sub
        End If
        ' EAType is the row filter and EAID the record key passed to EAUpdate. EAReturn is not
        ' inspected afterwards.
        EAType = "ApprovalID = " & DBID.Text
        EAID = DBID.Text
        Dim bizObject
        bizObject = CreateObject("EasyAccess.biz")
        EAReturn = bizObject.EAUpdate(EAID, "Approval", EAType, EAIssue, EAField, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ' DecisionDate is set only after EAUpdate returns without a handled error.
        DecisionDate.Text = Trim(EADate)
        Exit Sub
ErrorHandler:
        ' On a handled error, DecisionDate keeps its earlier text and the failure is reported on
        ' NumFoundLabel.
        Call LogError("Biz.ChangeApprovals.Approve_Click", Err.Description, Err.Number)
        NumFoundLabel.Text = "The approval was not saved."
        NumFoundLabel.ForeColor = Color.White
    End Sub

End Class
