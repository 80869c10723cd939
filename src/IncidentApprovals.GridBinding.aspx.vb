Imports System.Drawing
Partial Class IncidentApprovals
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Builds the approvals grid for the incident whose id is held in
    ''' Session("RecordLockIncidentID"). Columns are rebuilt on every call, then the rows are bound,
    ''' then the paging and count labels are set from the bound result.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim MyDataSet As DataSet
        Dim lngCount As Object
        Dim ctlBoundColumn As System.Web.UI.WebControls.BoundColumn
        Dim ctlButtonColumn As System.Web.UI.WebControls.ButtonColumn

        'this page is tied to IncidentHeader through IncidentID
        Dim MyValue As Object = Session("RecordLockIncidentID")
        ' With no incident id in the session, nothing is fetched and the grid and labels keep
        ' whatever they showed before.
        If MyValue Is Nothing Then
            Exit Sub
        End If
        'Connect to ClassExchangeNet component, instantiate an instance of the object 
        'Call the GetData Sub of the Component to grab data and place in the datagrid.
        Dim bizObject As Object
        ' The query takes approvals whose EAModule is 'Incident' and whose EAModuleID equals the
        ' session id. It returns at most 999 rows, in ascending Sequence order.
        bizObject = CreateObject("BizClass.NET")
        'this page is tied to IncidentHeader through IncidentID
        MyDataSet = bizObject.EAGet("Approval", "*", "EAModuleID= " & MyValue & " And EAModule = 'Incident'", 999, "Sequence Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' This is the total across all pages and becomes the "Of" figure below.
        ' DataGrid1.Items.Count holds only the rows on the current page.
        lngCount = MyDataSet.Tables(0).Rows.Count
        ' Columns are cleared before they are added, so repeated calls do not stack duplicate
        ' columns.
        DataGrid1.Columns.Clear()

        'ApprovalID
        ctlButtonColumn = New System.Web.UI.WebControls.ButtonColumn
        ctlButtonColumn.HeaderText = Application(Session("Language") & " ID")
        ctlButtonColumn.DataTextField = "ApprovalID"
        ' The grid passes this command name to its item command event when an ID link in this
        ' column is clicked.
        ctlButtonColumn.CommandName = "ApprovalID_Click"
        ctlButtonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(ctlButtonColumn)

        'Sequence
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = Application(Session("Language") & " Sequence")
        ctlBoundColumn.DataField = "Sequence"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'Comments
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = Application(Session("Language") & " Description")
        ctlBoundColumn.DataField = "Comments"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'ApprovalType
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = Application(Session("Language") & " Approval Type")
        ctlBoundColumn.DataField = "ApprovalType"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'Status
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = Application(Session("Language") & " Approval Status")
        ctlBoundColumn.DataField = "Status"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'ApprovalDeadline
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = Application(Session("Language") & " Deadline")
        ctlBoundColumn.DataField = "ApprovalDeadline"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'DecidedBy
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ' This header and the next are literal text, not language lookups, so they read the same
        ' in every language.
        ctlBoundColumn.HeaderText = "Decided By"
        ctlBoundColumn.DataField = "DecidedBy"
        DataGrid1.Columns.Add(ctlBoundColumn)


        'DecisionDate
        ctlBoundColumn = New System.Web.UI.WebControls.BoundColumn
        ctlBoundColumn.HeaderText = "Decision Date"
        ctlBoundColumn.DataField = "DecisionDate"
        DataGrid1.Columns.Add(ctlBoundColumn)

        'Bind the recordset to the grid
        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides the grid and page label. If the session search criteria string
        ' starts with "1=2", the count label is blanked; otherwise it shows the no-approvals
        ' caption.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Approvals for this Incident Request")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' For example, CurrentPageIndex 0 and PageCount 3 give "Viewing Page 1 Of 3", with the
            ' words taken from the language captions.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The arithmetic takes pages of ten rows. Page index 2 gives (3*10)-9 = 21, and with 4
            ' rows on that page LastRec is 21+4-1 = 24, so the label shows "21-24".
            Dim FirstRec As Integer = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            Dim LastRec As Integer = FirstRec + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & FirstRec & "-" & LastRec & " " & Application(Session("Language") & " Of") & " " & lngCount
            NumFoundLabel.ForeColor = Color.White
        End If

        MyDataSet.Dispose()
        bizObject = Nothing

        ' The saved page index is applied after DataBind. It therefore shapes the next bind, not
        ' the rows or labels produced above.
        If Not IsNothing(Session("IncidentApprovalsPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("IncidentApprovalsPageIndex"))
        End If

ErrorHandler:
    End Sub
'----------------------------------------------------------------------------------------------------------------------------------'
    Private Sub Approve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'NOTE justification is the field in the Approval table that holds the comments, 
        'which are entered under ActualApprover in this form
        'may not work as these were forms designed for data exchange not true classexchangenet
        ActualApprover.Text = Session("LoginID")
        'Get todays date
        Dim tmpDtTm As String
        ' The timestamp is assembled from unpadded parts. Month 3, day 4 and time 9:05:07 give
        ' "-3-4 9:5:7".
        Dim NowMonth, NowDay, NowYear As String
        Dim NowHour, NowMinute, NowSecond As String
        tmpDtTm = ""
        Dim dtNow As Date = Date.Now
        NowYear = Year(dtNow)
        NowMonth = Month(dtNow)
        NowDay = DateAndTime.Day(dtNow)
        NowHour = Hour(dtNow)
        NowMinute = Minute(dtNow)
        NowSecond = Second(dtNow)
        tmpDtTm = NowYear & "-" & NowMonth & "-" & NowDay & " " & NowHour & ":" & NowMinute & ":" & NowSecond

        ' Each slot holds one "Column = 'value'" assignment passed to EAUpdate. Only the first
        ' four are filled. Single quotes in the login id are doubled so the value stays inside its
        ' quotes.
        Dim myArray(255)
        myArray(0) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        myArray(1) = "LastModifiedDate = '" & Trim(tmpDtTm) & "'"
        myArray(2) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        myArray(3) = "DecisionDate = '" & Trim(tmpDtTm) & "'"
        Dim DateUpdated
        Dim LoginID As String
        LoginID = Session("LoginID")
        Dim Module1
        Dim RecID
        Dim bizObject As Object
        ' Val reads the leading number of DBID.Text. "12abc" gives 12, and text with no leading
        ' digits gives 0, making the filter "ApprovalID = 0".
        RecID = "ApprovalID = " & Val(DBID.Text)
        Module1 = DBID.Text
        bizObject = CreateObject("BizClass.NET")
        ''update the record
        DateUpdated = bizObject.EAUpdate(Module1, "Approval", RecID, LoginID, myArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ' The form shows the same string that was written to DecisionDate.
        DecisionDate.Text = Trim(tmpDtTm)

ErrorHandler:
    End Sub

End Class
