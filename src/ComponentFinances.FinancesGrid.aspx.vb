' Shows a component's finance records in a paged grid with a cost total, and provides helpers for
' checking permissions and login state. Every data call goes through a late-bound business object
' created by ProgID, passing the session's login type, login ID and session ID. BindData chooses
' its filter from session values (the display mode and the locked component ID), fetches the rows
' and their CostAmount sum, and copies the rows into a DataSet. It then rebuilds the grid columns
' and fills the page and count labels. Each routine installs its error handler only when the
' session's tracing value is "False"; any error then jumps to the end, and a function returns
' False.
Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With tracing on, no handler is set and errors reach the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' LDAP logins are passed to the permission check as a fixed role name in place of their
        ' own ID.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim HasPermission As Boolean
        Dim UserCheck As Object = CreateObject("EasyAccess.biz")
        ' The business object decides the flag; if this call fails while tracing is off, the
        ' function returns its default False.
        HasPermission = UserCheck.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = HasPermission
        UserCheck = Nothing

ErrorHandler:
    End Function


    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Single quotes are doubled so the ID can sit inside the quoted SQL literal of the filters
        ' below.
        Dim strAgentID As String = Replace(Session("LoginID"), "'", "''")

        Dim EAObjectAgent As Object = CreateObject("EasyAccess.biz")
        ' Agents are looked up first, and the LDAP login table is tried only when no agent row
        ' matches, so an ID found in both is judged by its Agents status.
        Dim rsTemp2 As ADODB.Recordset = EAObjectAgent.EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsTemp2.EOF Then
            StillLoggedIn = False
            rsTemp2.Close()

            EAObjectAgent = Nothing
            EAObjectAgent = CreateObject("EasyAccess.biz")
            rsTemp2 = EAObjectAgent.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsTemp2.EOF Then
                StillLoggedIn = False
            ElseIf rsTemp2.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            rsTemp2.MoveFirst()
            ' A null status on the agent row is treated the same as logged out.
            If IsDBNull(rsTemp2.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rsTemp2.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If

        rsTemp2.Close()
        EAObjectAgent = Nothing

ErrorHandler:
    End Function


    Public Sub SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "Contact" Then
        End If

        Dim TestSecurity As Boolean
        ' Read, Create and Delete are checked in that order against the Asset module, and each
        ' result overwrites TestSecurity.
        TestSecurity = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
        TestSecurity = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")

        TestSecurity = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")

ErrorHandler:
    End Sub


    Public Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim strSearchCriteria As String
        strSearchCriteria = Session("ComponentFinanceSearchCriteria")

        Dim rsTemp As New ADODB.Recordset

        Dim myObject, EAObjectSum As Object

        Dim rsTemp3 As New ADODB.Recordset

        myObject = CreateObject("EasyAccess.biz")
        ' In the "Available Finances" mode the grid lists finance rows with no FinanceID;
        ' otherwise it lists the rows attached to the component whose ID is held in session.
        If Session("ShowInDatagrid") = "Available Finances" Then

            strSearchCriteria = "FinanceID = '' or FinanceID is Null"
            ' Fetches at most 9999 rows, ordered by FinanceID.
            rsTemp = myObject.EAGet("Finance", "*", strSearchCriteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' The component ID is appended without quotes, so EAModuleID is compared as a number.
            strSearchCriteria = "EAModule = 'Component' and EAModuleID = " & Session("RecordLockComponentID")
            rsTemp = myObject.EAGet("Finance", "*", strSearchCriteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Dim RecordCount As Object
        ' RecordCount drives the total, the page-index reset and the "of N" text below.
        RecordCount = rsTemp.RecordCount

        If RecordCount > 0 Then
            EAObjectSum = CreateObject("EasyAccess.biz")
            ' The total uses the same filter that selected the grid rows.
            rsTemp3 = EAObjectSum.eaget("Finance", "sum(CostAmount) as C1", strSearchCriteria, 9999, "sum(CostAmount)", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The sum is fetched only when rows exist; with none, the label is blanked.
            SumLabel.Text = "Total Cost is " & rsTemp3.Fields("C1").Value
            rsTemp3.Close()
            EAObjectSum = Nothing
        Else
            SumLabel.Text = ""
        End If

        Dim myDataAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim myDataSet As New System.Data.DataSet
        ' Copies the ADO recordset into a DataTable named "Results", which is the table bound to
        ' the grid below.
        myDataAdapter.Fill(myDataSet, rsTemp, "Results")

        '=====================================================================
        'Dynamically add Datagrid Columns
        '=====================================================================
        DataGrid1.Columns.Clear()

        '----------------------------------------------------------
        'Add a column for the HTML reference
        '----------------------------------------------------------
        Dim Column0 As System.Web.UI.WebControls.ButtonColumn = New System.Web.UI.WebControls.ButtonColumn()
        ' Headers come from application entries keyed by the session language followed by the
        ' caption, e.g. the language value "French" reads the entry "French Finance ID".
        Column0.HeaderText = Application.Item(Session("Language") & " Finance ID")
        Column0.DataTextField = "FinanceID"
        ' Clicking a cell raises the grid's item command carrying this command name.
        Column0.CommandName = "FinanceID_Click"
        Column0.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Column0.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column0)

        '----------------------------------------------------------
        'Add a column for the Friendly
        '----------------------------------------------------------
        Dim Column3B As System.Web.UI.WebControls.BoundColumn = New System.Web.UI.WebControls.BoundColumn()
        Column3B.HeaderText = Application.Item(Session("Language") & " Cost Center Code")
        Column3B.DataField = "CostCenterCode"
        DataGrid1.Columns.Add(Column3B)

        Dim Column4B As System.Web.UI.WebControls.BoundColumn = New System.Web.UI.WebControls.BoundColumn()
        Column4B.HeaderText = Application.Item(Session("Language") & " Cost Center Name")
        Column4B.DataField = "CostCenterName"
        Column4B.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column4B)

        Dim Column5 As System.Web.UI.WebControls.BoundColumn = New System.Web.UI.WebControls.BoundColumn()
        Column5.HeaderText = Application.Item(Session("Language") & " Cost Amount")
        Column5.DataField = "CostAmount"
        Column5.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column5)

        Dim Column6 As System.Web.UI.WebControls.BoundColumn = New System.Web.UI.WebControls.BoundColumn()
        Column6.HeaderText = Application.Item(Session("Language") & " Description")
        Column6.DataField = "Description"
        Column6.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(150)
        DataGrid1.Columns.Add(Column6)

        ' Page size is assumed to be 10 here and in the range below. With fewer than 10 rows there
        ' is only one page. A page index kept from an earlier bind is reset when it would point
        ' past the last page.
        If RecordCount < 10 Or DataGrid1.CurrentPageIndex * 10 >= RecordCount Then
            ' Example: with 25 rows and index 3 left from an earlier bind, 3 × 10 = 30 ≥ 25, so
            ' the index drops to 0; index 2 gives 20 < 25 and stays.
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()

        ' When the current page has no items, the grid and page label are hidden and the count is
        ' cleared.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim top As Integer
            ' Gives the 1-based number of the first row on the page: index 2 gives 3 × 10 − 9 =
            ' 21, and with 5 items top2 is 25, shown as "21-25 Of 25".
            top = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            Dim top2 As Integer
            top2 = top + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & top & "-" & top2 & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        myDataAdapter.Dispose()
        myObject = Nothing

ErrorHandler:
    End Sub

End Class
