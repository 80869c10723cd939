' Handles the finance entries of one problem record on a page: checking permissions and login
' state, filling DataGrid1 with that problem's finance rows and a cost total, and copying
' non-blank form fields into session keys prefixed "ProblemFinance_". All data access goes through
' a late-bound "EasyAccess.biz" object that each routine creates for its own use. The routines
' share state only through the Session, reading keys such as "RecordLockProblemID",
' "ProblemFinanceSearchCriteria" and "ProblemFinanceDatagridPage" that they do not set themselves.
' Each routine writes a trace line unless tracing is off, and on any runtime error it writes the
' error to the event log and returns instead of rethrowing.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class ProblemFinance
    Inherits System.Web.UI.Page

    'Checks user permissions
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Any runtime error jumps to ErrorHandler, and since the return value is never assigned
        ' before the error, the function then returns False.
        On Error GoTo ErrorHandler

        ' Tracing is skipped only when the session value is exactly "False", so any other value,
        ' including an unset key, writes the trace line.
        If Session("Tracing") = "False" Then GoTo SkipDebug
        Trace.Write(Session("ModuleName"), Request.ServerVariables("URL") & " Private Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) as boolean")

SkipDebug:
        ' For the two LDAP login types the caller's ID is replaced by the login-type text itself,
        ' so the passed AgentID has no effect for those logins.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim oCheckPermissions As Object
        ' The business object decides the result; the session's login type, login ID and session
        ' ID are passed along with the requested permission and module.
        oCheckPermissions = CreateObject("EasyAccess.biz")
        CheckPermissions = oCheckPermissions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oCheckPermissions = Nothing

    Exit Function
ErrorHandler:
        Dim strError As String
        Dim strProcedureName As String
        strProcedureName = " Private Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) as boolean"

        ' The message joins number, description and source with "<br>" separators, so the
        ' event-log text contains those tags literally.
        If Err.Number <> 0 Then
            strError = "Error Number: " & Err.Number & "<br>" & _
              "Description: " & Err.Description & "<br>" & _
              "Source: " & Err.Source
            ' Resetting the handler and switching to Resume Next means a failure while writing to
            ' the event log is ignored rather than raising again from inside the handler.
            On Error GoTo -1 : On Error Resume Next
                EventLog.WriteEntry(Application("ApplicationPath"), Request.ServerVariables("URL") & " - " & strProcedureName & " - " & strError, EventLogEntryType.Error)
            Err.Clear()
        End If
    End Function

    'Checks if user logged in
    Public Function StillLoggedIn() As Boolean
        On Error GoTo ErrorHandler

        If Session("Tracing") = "False" Then GoTo SkipDebug
        Trace.Write(Session("ModuleName"), Request.ServerVariables("URL") & " Private Function StillLoggedIn() as boolean")

SkipDebug:

        ' Single quotes are doubled because the ID is placed inside a quoted literal in the filter
        ' string, for example O'Neil becomes O''Neil.
        Dim strLoginID As String = Replace(Session("LoginID"), "'", "''")

        Dim oTagActivity As Object
        oTagActivity = CreateObject("EasyAccess.biz")

        Dim rsLoggedIn As ADODB.Recordset
        rsLoggedIn = oTagActivity.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' No matching agent row means the login may be an LDAP login, so the same ID is looked up
        ' again in the LDAPLogin table.
        If rsLoggedIn.EOF Then
            StillLoggedIn = False
            rsLoggedIn.Close()
            oTagActivity = Nothing

            ' A new business object is created because the previous reference was released just
            ' above.
            oTagActivity = CreateObject("EasyAccess.biz")
            rsLoggedIn = oTagActivity.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsLoggedIn.EOF Then
                StillLoggedIn = False
            Else
                ' A null Status counts as logged in here, while the agent branch below treats a
                ' null Status as logged out; AndAlso stops the comparison from running on a null.
                If Not IsDBNull(rsLoggedIn.Fields("Status").Value) AndAlso rsLoggedIn.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' Only the first returned row's Status decides the result.
            rsLoggedIn.MoveFirst()
            If IsDBNull(rsLoggedIn.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsLoggedIn.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rsLoggedIn.Close()
        oTagActivity = Nothing

    Exit Function
' An error during either lookup leaves the return value False, so the caller sees the user as not
' logged in.
ErrorHandler:
        Dim strError As String
        Dim strProcedureName As String
        strProcedureName = " Private Function StillLoggedIn() as boolean"

        If Err.Number <> 0 Then
            strError = "Error Number: " & Err.Number & "<br>" & _
              "Description: " & Err.Description & "<br>" & _
              "Source: " & Err.Source
            On Error GoTo -1 : On Error Resume Next
                EventLog.WriteEntry(Application("ApplicationPath"), Request.ServerVariables("URL") & " - " & strProcedureName & " - " & strError, EventLogEntryType.Error)
            Err.Clear()
        End If
    End Function

    'Set the controls to be viewed on the Browser
    Public Function SetLoginView()
        On Error GoTo ErrorHandler

        If Session("Tracing") = "False" Then GoTo SkipDebug

        Trace.Write(Session("ModuleName"), Request.ServerVariables("URL") & " Private Function SetUserView()")

SkipDebug:

        If Session("LoginType") = "Contact" Then
        End If

        ' Passing start 1, count -1 and a binary compare to Replace doubles every single quote in
        ' the login ID, the same escaping StillLoggedIn applies before its lookup.
        CheckPermissions(Replace(Session("LoginID"), "'", "''", 1, -1, CompareMethod.Binary), "Read", "Incident")
        CheckPermissions(Replace(Session("LoginID"), "'", "''", 1, -1, CompareMethod.Binary), "Create", "Incident")
        CheckPermissions(Replace(Session("LoginID"), "'", "''", 1, -1, CompareMethod.Binary), "Delete", "Incident")

    Exit Function
ErrorHandler:
        Dim strError As String
        Dim strProcedureName As String
        strProcedureName = " Private Function SetLoginView()"

        If Err.Number <> 0 Then
            strError = "Error Number: " & Err.Number & "<br>" & _
              "Description: " & Err.Description & "<br>" & _
              "Source: " & Err.Source
            On Error GoTo -1 : On Error Resume Next
                EventLog.WriteEntry(Application("ApplicationPath"), Request.ServerVariables("URL") & " - " & strProcedureName & " - " & strError, EventLogEntryType.Error)
            Err.Clear()
        End If
    End Function


    'Execute the Query and bind the data
    Public Sub BindData()
        On Error GoTo ErrorHandler

        If Session("Tracing") = "False" Then GoTo SkipDebug

        Trace.Write(Session("ModuleName"), Request.ServerVariables("URL") & " Private Sub BindData()")

SkipDebug:

        ' The total below is computed with this session filter, not with the problem-ID filter
        ' used for the grid rows.
        Dim strSearchCriteria As String = Session("ProblemFinanceSearchCriteria")
        Dim CounterVariable1 As Integer
        Dim CounterVariable2 As Integer

        Dim rsFinance, rsFinance2 As New ADODB.Recordset
        Dim RecordCount As Object
        Dim oProblemFinance As Object
        oProblemFinance = CreateObject("EasyAccess.biz")
        ' CLng turns an unset session value into 0, and formatting with the invariant culture
        ' keeps the number as plain digits in the filter, for example problem 42 gives "EAModule =
        ' 'Problem' and EAModuleID = 42".
        Dim lngProblemID As Long = CLng(Session("RecordLockProblemID"))
        rsFinance = oProblemFinance.EAGet("Finance", "*", "EAModule = 'Problem' and EAModuleID = " & lngProblemID.ToString(System.Globalization.CultureInfo.InvariantCulture), 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' ADO reports -1 when a recordset cannot give its count, which would take the Else branch
        ' and leave the total label blank.
        RecordCount = rsFinance.RecordCount
        If RecordCount > 0 Then
            Dim oSum As Object
            oSum = CreateObject("EasyAccess.biz")
            rsFinance2 = oSum.eaget("Finance", "sum(CostAmount) as C1", strSearchCriteria, 9999, "sum(CostAmount)", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The label text comes from an application entry whose key is the session language
            ' plus " Total Cost is", so with language "English" the key is "English Total Cost
            ' is", and the summed C1 value is appended after a space.
            SumLabel.Text = Application.Item(Session("Language") & " Total Cost is") & " " & rsFinance2.Fields("C1").Value
            rsFinance2.Close()
            oSum = Nothing
        Else
            SumLabel.Text = ""
        End If

        Dim myDataAdapter As New OleDb.OleDbDataAdapter()
        Dim myDataSet As New DataSet()
        ' Fill copies the ADO recordset's rows into a DataTable named "Results", which becomes the
        ' first table that the grid binds to.
        myDataAdapter.Fill(myDataSet, rsFinance, "Results")

        ' Columns are cleared and rebuilt on every bind, so repeated calls do not add duplicate
        ' columns.
        DataGrid1.Columns.Clear()

        Dim ButtonColumn1 As New ButtonColumn()
        ButtonColumn1.HeaderText = Application.Item(Session("Language") & " Finance ID")
        ButtonColumn1.DataTextField = "FinanceID"
        ' Clicking a Finance ID link raises the grid's ItemCommand with this command name.
        ButtonColumn1.CommandName = "FinanceID_Click"
        ButtonColumn1.ItemStyle.ForeColor = Color.Blue
        ButtonColumn1.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(ButtonColumn1)

        Dim BoundColumn2 As New BoundColumn()
        BoundColumn2.HeaderText = Application.Item(Session("Language") & " Cost Center Name")
        BoundColumn2.DataField = "CostCenterName"
        BoundColumn2.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(BoundColumn2)

        Dim BoundColumn1 As New BoundColumn()
        BoundColumn1.HeaderText = Application.Item(Session("Language") & " Cost Amount")
        BoundColumn1.DataField = "CostAmount"
        BoundColumn1.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(BoundColumn1)

        Dim BoundColumn4 As New BoundColumn()
        BoundColumn4.HeaderText = Application.Item(Session("Language") & " Description")
        BoundColumn4.DataField = "Description"
        BoundColumn4.ItemStyle.Width = Unit.Pixel(150)
        DataGrid1.Columns.Add(BoundColumn4)

        ' With fewer than 20 rows the grid starts on its first page, but a page index stored in
        ' the session still takes precedence.
        If RecordCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        If IsNothing(Session("ProblemFinanceDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = Session("ProblemFinanceDatagridPage")
        End If

        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(RecordCount) Then
            ' With a PageSize of 20, 45 rows and a stored page index of 5, 5*20 = 100 is at least
            ' 45, so the index becomes 44 \ 20 = 2, the third page; with 0 rows, (-1) \ 20
            ' truncates to 0.
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(RecordCount) - 1) \ DataGrid1.PageSize)
        End If

        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides both the grid and the page label and clears the count text.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' The row range assumes 20 rows per page: page index 2 gives 3*20-19 = 41, and with 5
            ' rows shown the label reads 41-45 of the total count.
            CounterVariable1 = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            CounterVariable2 = CounterVariable1 + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CounterVariable1 & "-" & CounterVariable2 & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = Color.White
        End If

        myDataAdapter.Dispose()

        oProblemFinance = Nothing

    Exit Sub
' An error here stops binding part-way, so the grid and labels keep whatever state they had
' reached.
ErrorHandler:
        Dim strError As String
        Dim strProcedureName As String
        strProcedureName = " Private Sub BindData()"

        If Err.Number <> 0 Then
            strError = "Error Number: " & Err.Number & "<br>" & _
            "Description: " & Err.Description & "<br>" & _
            "Source: " & Err.Source
            On Error GoTo -1 : On Error Resume Next
                EventLog.WriteEntry(Application("ApplicationPath"), Request.ServerVariables("URL") & " - " & strProcedureName & " - " & strError, EventLogEntryType.Error)
            Err.Clear()
        End If

    End Sub

    'Save dirty data into session variables
    Private Sub SaveDirtyData()
        On Error GoTo ErrorHandler

        If Session("Tracing") = "False" Then GoTo SkipDebug

        Trace.Write(Session("ModuleName"), Request.ServerVariables("URL") & " Private Sub SaveDirtyData()")

SkipDebug:

        ' The locked problem ID is copied to the "ProblemID" key so both keys hold the same
        ' record.
        If IsNothing(Session("RecordLockProblemID")) = False Then
            Session.Remove("ProblemID")
            Session.Add("ProblemID", Session("RecordLockProblemID"))
        End If

        ' Only non-blank values are stored, with whitespace-only text counting as blank, so
        ' clearing a field leaves its earlier session copy in place.
        If Trim(PONumber.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_PONumber")
            Session.Add("ProblemFinance_PONumber", PONumber.Text)
        End If

        If Trim(PurchaseDate.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_PurchaseDate")
            Session.Add("ProblemFinance_PurchaseDate", PurchaseDate.Text)
        End If

        If Trim(CostDate.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostDate")
            Session.Add("ProblemFinance_CostDate", CostDate.Text)
        End If

        If Trim(ProjectNumber.Text).Length <> 0 Then
            ' The project number is stored under the "PRNumber" key, not under a key named after
            ' the control.
            Session.Remove("ProblemFinance_PRNumber")
            Session.Add("ProblemFinance_PRNumber", ProjectNumber.Text)
        End If

        If Trim(InvoiceNumber.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_InvoiceNumber")
            Session.Add("ProblemFinance_InvoiceNumber", InvoiceNumber.Text)
        End If

        ' List fields store both the visible text and the value; if a list has no selected item,
        ' SelectedItem is Nothing, the access raises an error, and the handler ends the routine
        ' before the remaining fields are saved.
        If Trim(CostCategory.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostCategory_Text")
            Session.Add("ProblemFinance_CostCategory_Text", CostCategory.SelectedItem.Text)
            Session.Remove("ProblemFinance_CostCategory_Value")
            Session.Add("ProblemFinance_CostCategory_Value", CostCategory.SelectedItem.Value)
        End If

        If Trim(CostTerm.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostTerm_Text")
            Session.Add("ProblemFinance_CostTerm_Text", CostTerm.SelectedItem.Text)
            Session.Remove("ProblemFinance_CostTerm_Value")
            Session.Add("ProblemFinance_CostTerm_Value", CostTerm.SelectedItem.Value)
        End If

        If Trim(Description.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_Description")
            Session.Add("ProblemFinance_Description", Description.Text)
        End If

        If Trim(CostCenterCode.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostCenterCode_Text")
            Session.Add("ProblemFinance_CostCenterCode_Text", CostCenterCode.SelectedItem.Text)
            Session.Remove("ProblemFinance_CostCenterCode_Value")
            Session.Add("ProblemFinance_CostCenterCode_Value", CostCenterCode.SelectedItem.Value)
        End If

        If Trim(BudgetCode.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_BudgetCode_Text")
            Session.Add("ProblemFinance_BudgetCode_Text", BudgetCode.SelectedItem.Text)
            Session.Remove("ProblemFinance_BudgetCode_Value")
            Session.Add("ProblemFinance_BudgetCode_Value", BudgetCode.SelectedItem.Value)
        End If

        If Trim(AccountingCode.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_AccountingCode_Text")
            Session.Add("ProblemFinance_AccountingCode_Text", AccountingCode.SelectedItem.Text)
            Session.Remove("ProblemFinance_AccountingCode_Value")
            Session.Add("ProblemFinance_AccountingCode_Value", AccountingCode.SelectedItem.Value)
        End If

        If Trim(CostType.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostType_Text")
            Session.Add("ProblemFinance_CostType_Text", CostType.SelectedItem.Text)
            Session.Remove("ProblemFinance_CostType_Value")
            Session.Add("ProblemFinance_CostType_Value", CostType.SelectedItem.Value)
        End If

        If Trim(UnitPrice.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_UnitPrice")
            Session.Add("ProblemFinance_UnitPrice", UnitPrice.Text)
        End If

        If Trim(SalesTax.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_SalesTax")
            Session.Add("ProblemFinance_SalesTax", SalesTax.Text)
        End If

        If Trim(CostAmount.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostAmount")
            Session.Add("ProblemFinance_CostAmount", CostAmount.Text)
        End If

        If Trim(Currency.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_Currency")
            Session.Add("ProblemFinance_Currency", Currency.Text)
        End If

        If Trim(CostCenterName.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_CostCenterName_Text")
            Session.Add("ProblemFinance_CostCenterName_Text", CostCenterName.SelectedItem.Text)
            Session.Remove("ProblemFinance_CostCenterName_Value")
            Session.Add("ProblemFinance_CostCenterName_Value", CostCenterName.SelectedItem.Value)
        End If

        ' The last-modified and submitter fields are saved like the editable fields whenever their
        ' text is non-blank.
        If Trim(LastModifiedDate.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_LastModifiedDate")
            Session.Add("ProblemFinance_LastModifiedDate", LastModifiedDate.Text)
        End If

        If Trim(LastModifiedBy.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_LastModifiedBy")
            Session.Add("ProblemFinance_LastModifiedBy", LastModifiedBy.Text)
        End If

        If Trim(SubmitDate.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_SubmitDate")
            Session.Add("ProblemFinance_SubmitDate", SubmitDate.Text)
        End If

        If Trim(Submitter.Text).Length <> 0 Then
            Session.Remove("ProblemFinance_Submitter")
            Session.Add("ProblemFinance_Submitter", Submitter.Text)
        End If

    Exit Sub
' Fields already copied before an error stay in the session; those after it are not saved.
ErrorHandler:
        Dim strError As String
        Dim strProcedureName As String
        strProcedureName = " Private Sub SaveDirtyData()"

        If Err.Number <> 0 Then
            strError = "Error Number: " & Err.Number & "<br>" & _
            "Description: " & Err.Description & "<br>" & _
            "Source: " & Err.Source
            On Error GoTo -1 : On Error Resume Next
                EventLog.WriteEntry(Application("ApplicationPath"), Request.ServerVariables("URL") & " - " & strProcedureName & " - " & strError, EventLogEntryType.Error)
            Err.Clear()
        End If

    End Sub

End Class
