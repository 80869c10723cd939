Imports System.Data
Imports System.Web.Mail
Imports System
Imports System.Data.Sql
Imports System.Configuration
Imports BizObjects
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class KnownErrorSearch
    Inherits System.Web.UI.Page

    'This string will be used inside each procedure in this class.

    Public Function SetLoginView()
        On Error GoTo Err_Handler
        'This routine will run everytime the pageloads in this class 
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' Contact logins leave the buttons as they are.
        If Session("LoginType") = "Contact" Then
            'Not going to happen
        Else
            ' The login ID is passed with single quotes doubled, the same form used in the query
            ' text in BindData.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''", Compare:=vbBinaryCompare), "Read", "Incident") = False Then
                Me.KnownError.Enabled = False
                Me.SearchButton.Enabled = False
            End If
        End If

        'The goal is to hide the incident tabs and page functions if not in record lock mode
        If Session("RecordLockKnownErrorID") Is Nothing Then
            Me.Worklog.Enabled = False
            Me.Attachments.Enabled = False
            Me.Audit.Enabled = False
            Me.Resolution.Enabled = False
            Me.Associations.Enabled = False
        Else
            Me.Worklog.Enabled = True
            Me.Attachments.Enabled = True
            Me.Audit.Enabled = True
            Me.Resolution.Enabled = True
            Me.Associations.Enabled = True
        End If
        Exit Function
Err_Handler:
        ShowErrorMessage()
    End Function

    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        On Error GoTo Err_Handler
        'This routine will allow the user to sort the columns in the datagrid
        'In order to sort the column you merely click the column header name
        'Wow, lots of code to implement this simple looking feature, oh, visual studio helps alot though

        'Start
        If Session("Tracing") = "False" Then On Error GoTo 0

        'Only the sortable columns of the datagrid are accepted as sort column
        Select Case e.SortExpression
            ' The sort expression is joined into the order-by text given to EAGet, so only these
            ' names ever reach it. Summary has no sort expression and is not listed.
            Case "KnownErrorID", "CompanyName", "Impact", "Status", "Priority", "ContactPhone", "AssignedTo"
            Case Else
                Exit Sub
        End Select

        'Here we are trying to set the descending order when they click the column
        'first time. Next time ascending.
        If Session("KnownErrorSearchSortColumn") = e.SortExpression Then
            ' Only a repeat click on the same column flips the order. Clicking a different column
            ' keeps whatever order was last used, so it is not always Desc.
            If Session("KnownErrorSearchSortOrder") = "Desc" Then
                Session.Remove("KnownErrorSearchSortOrder")
                Session.Add("KnownErrorSearchSortOrder", "Asc")
            Else
                Session.Remove("KnownErrorSearchSortOrder")
                Session.Add("KnownErrorSearchSortOrder", "Desc")
            End If
        End If

        'Now we know the sort column and the sort order
        'Set the session data to their values.
        Session.Remove("KnownErrorSearchSortColumn")
        Session.Add("KnownErrorSearchSortColumn", e.SortExpression)
        Session.Remove("KnownErrorSearchSortColumnNumber")

        'Here we are setting the column number so later on when the BindData
        'routine is run we can paint the column gray so the user knows
        'which column they are sorting by.
        If Session("KnownErrorSearchSortColumn") = "KnownErrorID" Then
            ' These numbers must match the column order built in BindData (0 ID through 6
            ' AssignedTo), or the wrong column is painted gray.
            Session.Add("KnownErrorSearchSortColumnNumber", 0)
        End If
        If Session("KnownErrorSearchSortColumn") = "CompanyName" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 1)
        End If
        If Session("KnownErrorSearchSortColumn") = "Impact" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 2)
        End If
        If Session("KnownErrorSearchSortColumn") = "Status" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 3)
        End If
        If Session("KnownErrorSearchSortColumn") = "Priority" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 4)
        End If
        If Session("KnownErrorSearchSortColumn") = "ContactPhone" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 5)
        End If
        If Session("KnownErrorSearchSortColumn") = "AssignedTo" Then
            Session.Add("KnownErrorSearchSortColumnNumber", 6)
        End If

        Me.BindData()
        Exit Sub
Err_Handler:
        ShowErrorMessage()
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'Let's try to code some paging for this grid.
        Me.DataGrid1.CurrentPageIndex = e.NewPageIndex

        'Used to figure out what page we are using and which column to sort on
        Session.Remove("KnownErrorSearchDatagridPage")
        ' The page index is kept in session so BindData can restore it after rebinding.
        Session.Add("KnownErrorSearchDatagridPage", DataGrid1.CurrentPageIndex)

        Me.BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        On Error GoTo Err_Handler
        'This routine will fire everytime the user clicks on the datagrid, they would work in conjunction with eachother
        Dim KnownErrorDBTimestamp As Date
        KnownErrorDBTimestamp = Application("KnownErrorDBTimestamp")

        'First we need to test which Field the user touched.. Then we run code based on that Field
        If e.CommandName = "KnownErrorID_Click" Then
            'Get the clicked KnownErrorID
            Dim KnownErrorID As String
            'If the Timestamp stored in the database is later than the time the user pressed the search button
            'then we know that another user had edited what this user is looking at on the screen. In which
            'case, we will tell the user to research the incidents again
            If DateDiff(DateInterval.Second, KnownErrorDBTimestamp, Session("KnownErrorSearchResultsTimestamp")) < 0 Then
                'Check first if the time stamp was caused by my own session, i.e. if I searched on K incidents
                'and then immediately selected incindent K123 then don't tell the user that they are out-of-date
                'with their search results.
                If Not CurrentSession.Equals(Application("KnownErrorSubmitterSessionID")) Then
                    ' The rebind and the new stamp make the next click on this list pass the
                    ' check, until another edit moves the database stamp past it again.
                    BindData()
                    Session.Remove("KnownErrorSearchResultsTimestamp")
                    Session.Add("KnownErrorSearchResultsTimestamp", System.DateTime.Now)
                    ' Screen text is looked up in Application by the language prefix plus the
                    ' English phrase. Headers and labels below use the same pattern.
                    NumFoundLabel.Text = Application(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If

            'Let's clear the screen of errors and hold marks
            GoneOut()
            ' DataKeys holds keys only for the rows on the current page, and ItemIndex is also
            ' page-relative, so the two line up on any page. The stale check above runs before
            ' GoneOut and ClearDirtydata, so a refused click leaves the screen state alone.
            KnownErrorID = Me.DataGrid1.DataKeys(e.Item.ItemIndex)
            ClearDirtydata()
            Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
            ' Only the ID is handed over here, through session. KnownError.aspx reads this key.
            Session.Add("RecordLockKnownErrorIDTryAndGetLock", KnownErrorID)
            Response.Redirect("KnownError.aspx")
        End If
        Exit Sub
Err_Handler:
        ShowErrorMessage()
    End Sub

    Public Sub BindData()
        On Error GoTo Err_Handler
        'This routine will bind the DataGrid
        If Session("Tracing") = "False" Then On Error GoTo 0

        Dim SqlString As String
        Dim MaxRows, SortByField, SortByOrder As Object
        Dim FirstRowNum, LastRowNum As Integer
        Dim SubmitterDS As New DataSet
        Dim PriorityColumn As BoundColumn
        Dim SubmittedByColumn As BoundColumn
        Dim AssignedToColumn As BoundColumn
        Dim CategoryColumn As BoundColumn
        Dim CreatedColumn As BoundColumn
        Dim PhoneColumn As BoundColumn
        Dim ImpactColumn As BoundColumn
        Dim SummaryColumn As BoundColumn
        Dim CompanyColumn As BoundColumn
        Dim i As Integer
        Dim KnownErrorLinkButton As ButtonColumn

        'Set up the datagrid and bind it, like it should be
        SqlString = Session("gbl_KnownErrorSearchCriteriaString")
        MaxRows = Session("MaxRows")
        SortByField = Session("gbl_KnownErrorSortByField")
        SortByOrder = Session("gbl_KnownErrorSortByOrder")

        ' Text is appended directly, so the stored criteria must be a complete condition that can
        ' take an "And" suffix. Rows with IDs of zero or below are always excluded.
        SqlString &= (" And KnownErrorID > 0")

        ' On the first bind, results are sorted by ID descending and column 0 is painted. These
        ' three defaults must agree with each other.
        If IsNothing(Session("KnownErrorSearchSortOrder")) Then
            Session.Add("KnownErrorSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("KnownErrorSearchSortColumn")) Then
            Session.Add("KnownErrorSearchSortColumn", "KnownErrorID")
        End If
        If IsNothing(Session("KnownErrorSearchSortColumnNumber")) Then
            Session.Add("KnownErrorSearchSortColumnNumber", 0)
        End If

        ' Non-admin agents without Global View see only rows assigned to them, rows with no
        ' assignee and no group, or rows for groups they belong to. Admins and other login types
        ' skip this filter.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''", Compare:=vbBinaryCompare), "Global View", "Incident") = False Then
                SqlString = "(" & SqlString & ") and ((AssignedTo = '" & Replace(Session("LoginID"), "'", "''", Compare:=vbBinaryCompare) & _
                    "') or ((AssignedToGroup = '' or AssignedToGroup is Null) and (AssignedTo = '' or AssignedTo is Null)) or (AssignedToGroup in (select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & _
                    Replace(Session("LoginID"), "'", "''", Compare:=vbBinaryCompare) & "'))))"
            End If
        End If

        Dim objBizLogic As Object = CreateObject("BizClass.NET")
        ' The field list must include every DataField bound below. The order-by text is the column
        ' name followed by Asc or Desc.
        SubmitterDS = objBizLogic.EAGet("KnownError", _
                                        "KnownErrorID, " & _
                                        "CompanyName, " & _
                                        "FirstName + ' ' + LastName as Contact, " & _
                                        "Impact, " & _
                                        "Status, " & _
                                        "Priority, " & _
                                        "StartDate, " & _
                                        "ContactPhone, " & _
                                        "AssignedTo, " & _
                                        "Summary", SqlString, MaxRows, Session("KnownErrorSearchSortColumn") & " " & Session("KnownErrorSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizLogic = Nothing

        'Lets see how many rows we found
        Dim totalcalls As Object
        ' This counts every row returned, not just the current page, so the label shows the
        ' overall total.
        totalcalls = SubmitterDS.Tables(0).Rows.Count

        'Clear the datagrid so it can be rebound
        Me.DataGrid1.Columns.Clear()

        'This first column is the ID column, where we control the font, color, sorting and so on.
        KnownErrorLinkButton = New ButtonColumn
        KnownErrorLinkButton.HeaderText = Application(Session("Language") & " ID")
        KnownErrorLinkButton.DataTextField = "KnownErrorID"
        KnownErrorLinkButton.SortExpression = "KnownErrorID"
        KnownErrorLinkButton.CommandName = "KnownErrorID_Click"
        KnownErrorLinkButton.ItemStyle.ForeColor = Color.Blue
        Me.DataGrid1.Columns.Add(KnownErrorLinkButton)

        'This next column is the CompanyName column
        CompanyColumn = New BoundColumn
        CompanyColumn.HeaderText = Application(Session("Language") & " Company")
        CompanyColumn.DataField = "CompanyName"
        CompanyColumn.SortExpression = "CompanyName"
        Me.DataGrid1.Columns.Add(CompanyColumn)

        'This next column is the impact column
        ImpactColumn = New BoundColumn
        ImpactColumn.HeaderText = Application(Session("Language") & " Impact")
        ImpactColumn.DataField = "Impact"
        ImpactColumn.SortExpression = "Impact"
        Me.DataGrid1.Columns.Add(ImpactColumn)

        'This next column is the Status column
        CategoryColumn = New BoundColumn
        CategoryColumn.HeaderText = Application(Session("Language") & " Status")
        CategoryColumn.DataField = "Status"
        CategoryColumn.SortExpression = "Status"
        Me.DataGrid1.Columns.Add(CategoryColumn)

        'This next column is the Priority column
        PriorityColumn = New BoundColumn
        PriorityColumn.HeaderText = Application(Session("Language") & " Priority")
        PriorityColumn.DataField = "Priority"
        PriorityColumn.SortExpression = "Priority"
        Me.DataGrid1.Columns.Add(PriorityColumn)

        'This is the phone column
        PhoneColumn = New BoundColumn
        PhoneColumn.HeaderText = Application(Session("Language") & " Phone")
        PhoneColumn.DataField = "ContactPhone"
        PhoneColumn.SortExpression = "ContactPhone"
        Me.DataGrid1.Columns.Add(PhoneColumn)

        'This column shows primarily, who is actually assigned to this ticket
        AssignedToColumn = New BoundColumn
        AssignedToColumn.HeaderText = Application(Session("Language") & " Assigned To")
        AssignedToColumn.DataField = "AssignedTo"
        AssignedToColumn.SortExpression = "AssignedTo"
        Me.DataGrid1.Columns.Add(AssignedToColumn)

        'This last column is a brief summary
        SummaryColumn = New BoundColumn
        SummaryColumn.HeaderText = Application(Session("Language") & " Summary")
        SummaryColumn.DataField = "Summary"
        Me.DataGrid1.Columns.Add(SummaryColumn)


        'This line is making sure we are always on the correct page when this datagrid is clicked
        'If this line was not here, we would always be taken back to page one.
        If Not IsNothing(Session("KnownErrorSearchDatagridPage")) Then
            Me.DataGrid1.CurrentPageIndex = Session("KnownErrorSearchDatagridPage")
        End If
        'Here we check the number of rows returned, if 0 then we hide stuff else we show stuff
        'Reinitialize the pages to 0 and out datagrid to one page
        If totalcalls = 0 Then
            Session.Remove("KnownErrorSearchDatagridPage")
            Session.Add("KnownErrorSearchDatagridPage", 0)
        End If
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If Me.DataGrid1.CurrentPageIndex * Me.DataGrid1.PageSize >= CInt(totalcalls) Then
            Me.DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(totalcalls) - 1) \ Me.DataGrid1.PageSize)
        End If
        Me.DataGrid1.DataSource = SubmitterDS.Tables(0)
        Me.DataGrid1.DataBind()

        If Me.DataGrid1.Items.Count = 0 Then
            'If we have no hits then get rid of the paging label 
            Me.PageLabel1.Visible = False
            Me.DataGrid1.Visible = False

            'In addition we need to change to verbage on the hit label
            If Left(Session("gbl_KnownErrorSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            'Display the page number the user is looking at
            Me.PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & CInt(DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & Me.DataGrid1.PageCount
            Me.PageLabel1.Visible = True
            Me.PageLabel1.ForeColor = Color.White
            Me.DataGrid1.Visible = True
            ' This assumes 20 rows per page, so it has to change if the grid's page size changes.
            ' For example, page index 2 gives 3*20-19 = 41, and a last page of 5 rows shows 41-45.
            FirstRowNum = (Me.DataGrid1.CurrentPageIndex + 1) * 20 - 19
            LastRowNum = (FirstRowNum) + Me.DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & FirstRowNum & "-" & LastRowNum & " " & Application(Session("Language") & " Of") & " " & totalcalls
            NumFoundLabel.ForeColor = Color.White
        End If

        SubmitterDS.Dispose()
        objBizLogic = Nothing

        'Here I am painting the column that the user is sorting by, gray
        Me.DataGrid1.Columns(CInt(Session("KnownErrorSearchSortColumnNumber"))).HeaderStyle.BackColor = Color.Gainsboro
        Me.DataGrid1.Columns(CInt(Session("KnownErrorSearchSortColumnNumber"))).ItemStyle.BackColor = Color.Gainsboro

        'Let's make sure we color the closed ones differently so they aren't so apparent
        For i = 0 To Me.DataGrid1.Items.Count - 1
            'Here we make only the new ones red so the user knows, bold too
            If Me.DataGrid1.Items(i).Cells(4).Text = "1" Then
                Me.DataGrid1.Items(i).Cells(0).ForeColor = Color.Red
                Me.DataGrid1.Items(i).Cells(4).ForeColor = Color.Red
                Me.DataGrid1.Items(i).Cells(4).Font.Bold = True
            End If
            ' Status is compared with the translated text for the session language, so stored
            ' status values must equal that translation to be coloured.
            If (Me.DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Closed") _
            Or Me.DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Cancelled")) Then
                Me.DataGrid1.Items(i).ForeColor = Color.DimGray
                Me.DataGrid1.Items(i).Cells(0).ForeColor = Color.DimGray
                Me.DataGrid1.Items(i).Cells(4).ForeColor = Color.DimGray
                Me.DataGrid1.Items(i).Cells(4).Font.Bold = False
            End If
            If Me.DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " Open") _
              Or Me.DataGrid1.Items(i).Cells(3).Text = Application(Session("Language") & " New") Then
                Me.DataGrid1.Items(i).ForeColor = Color.DarkGreen
            End If
        Next

        Exit Sub
Err_Handler:
        ShowErrorMessage()
    End Sub

End Class
