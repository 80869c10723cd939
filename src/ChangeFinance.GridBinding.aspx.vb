Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Asks EasyAccess.biz whether AgentID has PermissionType on EAModule. For LDAP logins, the
    ''' fixed IDs "LDAP-Agent" or "LDAP-Contact" replace the ID passed in.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' The trap here works the opposite way from the event handlers. It is set first and then
        ' switched off with On Error GoTo 0 when Tracing is "False". So errors reach the error
        ' page only when Tracing holds some other value.
        On Error GoTo PopupErr1
        Dim tempCheckPermissions As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim myObj As Object
        myObj = CreateObject("EasyAccess.biz")
        tempCheckPermissions = myObj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
PopupExit1:
        CheckPermissions = tempCheckPermissions
        myObj = Nothing
        Exit Function
PopupErr1:
        Response.Redirect("../ErrorPage.aspx?ErrorText=" & Err.Description)
    End Function

    ''' <summary>
    ''' Reports whether the session's LoginID is still logged in. Agents is checked first, and
    ''' LDAPLogin only when no agent row matches. No matching row, a null Status or Status "Logged
    ''' Out" gives False. Any other status gives True.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        On Error GoTo PopupErr1
        Dim tempStillLoggedIn As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If
        Dim RequestID As String
        RequestID = Replace(Session("LoginID"), "'", "''")
        Dim myObj As Object
        Dim tempMyRst As ADODB.Recordset
        myObj = CreateObject("EasyAccess.biz")
        tempMyRst = myObj.EAGet("Agents", "Status", "AgentID ='" & RequestID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If tempMyRst.EOF Then
            tempStillLoggedIn = False
            ' The agent recordset is closed and a fresh biz object is created before the same
            ' recordset variable takes the LDAPLogin query.
            tempMyRst.Close()
            myObj = Nothing
            myObj = CreateObject("EasyAccess.biz")
            tempMyRst = myObj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & RequestID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If tempMyRst.EOF Then
                tempStillLoggedIn = False
            Else
                If IsDBNull(tempMyRst.Fields.Item("Status").Value) OrElse tempMyRst.Fields.Item("Status").Value = "Logged Out" Then
                    tempStillLoggedIn = False
                Else
                    tempStillLoggedIn = True
                End If
            End If
        Else
            tempMyRst.MoveFirst()
            If IsDBNull(tempMyRst.Fields.Item("Status").Value) Then
                tempStillLoggedIn = False
            Else
                If tempMyRst.Fields.Item("Status").Value = "Logged Out" Then
                    tempStillLoggedIn = False
                Else
                    tempStillLoggedIn = True
                End If
            End If
        End If
        tempMyRst.Close()
        myObj = Nothing
PopupExit1:
        StillLoggedIn = tempStillLoggedIn
        Exit Function
PopupErr1:
        Response.Redirect("../ErrorPage.aspx?ErrorText=" & Err.Description)
    End Function

    ''' <summary>
    ''' Runs the Read, Create and Delete checks on the Change module for the current login ID, with
    ''' its single quotes doubled. Page_Load calls this after the lookup lists are filled.
    ''' </summary>
    Function SetLoginView()
        On Error GoTo PopupErr1
        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If
        If Session("LoginType") = "Contact" Then
        End If
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change")
PopupExit1:
        Exit Function
PopupErr1:
        Response.Redirect("../ErrorPage.aspx?ErrorText=" & Err.Description)
    End Function

    ''' <summary>
    ''' The new page index is kept in session so Page_Load can restore it on the next request. The
    ''' highlight key is removed because row positions differ on another page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ChangeFinancePageIndex")
        Session.Add("ChangeFinancePageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedChangeFinanceDatagridID")
        BindData()
    End Sub

    ''' <summary>
    ''' Fills DataGrid1 with Finance rows that match the session's ChangeFinanceSearchCriteria. When
    ''' ShowInDatagrid is "Available Finances", it shows rows with an empty or null FinanceID
    ''' instead. A second query totals CostAmount for SumLabel. Then the columns are rebuilt, the
    ''' page index is clamped, the data is bound and the paging labels are set.
    ''' </summary>
    Sub BindData()
        On Error GoTo PopupErr1
        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If
        Dim Criteria As String
        Criteria = Session("ChangeFinanceSearchCriteria")
        Dim TotalRecords
        Dim FirstRec As Integer
        Dim LastRec As Integer
        Dim objDA As OleDbDataAdapter
        Dim objDS As DataSet
        Dim MylabelColumn As BoundColumn 'dynamic declarations
        Dim MybuttonColumn As ButtonColumn
        Dim MydoubleColumn As BoundColumn
        Dim MystringColumn As BoundColumn
        Dim myRst As New ADODB.Recordset
        Dim mySumRst As New ADODB.Recordset
        Dim myObj As Object
        Dim mySumObj As Object
        myObj = CreateObject("EasyAccess.biz")
        If Session("ShowInDatagrid") = "Available Finances" Then
            ' Criteria is overwritten here, so the sum query below also totals under this filter.
            Criteria = "FinanceID = '' or FinanceID is Null"
            myRst = myObj.EAGet("Finance", "*", Criteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            myRst = myObj.EAGet("Finance", "*", Criteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        ' TotalRecords decides whether a total is shown and drives both the page clamp and the "of
        ' N" text.
        TotalRecords = myRst.RecordCount
        If TotalRecords > 0 Then
            mySumObj = CreateObject("EasyAccess.biz")
            ' The total comes back as column C1 under the same criteria as the grid rows.
            mySumRst = mySumObj.EAGet("Finance", "sum(CostAmount) as C1", Criteria, 9999, "sum(CostAmount)", Session("LoginType"), Session("LoginID"), Session.SessionID)
            SumLabel.Text = Application.Item(Session("Language") & " Total Cost is") & " " & mySumRst.Fields.Item("C1").Value
            mySumRst.Close()
            mySumObj = Nothing
        Else
            SumLabel.Text = ""
        End If
        objDA = New OleDbDataAdapter
        objDS = New DataSet
        ' This OleDbDataAdapter.Fill overload copies the rows of an ADO Recordset into a DataSet
        ' table named "Results", which the grid can bind to.
        objDA.Fill(objDS, myRst, "Results")
        ' Columns are added in code on every call. Without clearing them first, each BindData
        ' would append another four columns.
        DataGrid1.Columns.Clear()
        MybuttonColumn = New ButtonColumn()
        MybuttonColumn.HeaderText = Application.Item(Session("Language") & " Finance ID")
        MybuttonColumn.DataTextField = "FinanceID"
        ' This command name is what the grid's ItemCommand event receives when a FinanceID link is
        ' clicked.
        MybuttonColumn.CommandName = "FinanceID_Click"
        MybuttonColumn.ItemStyle.ForeColor = Color.Blue
        MybuttonColumn.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(MybuttonColumn)

        MylabelColumn = New BoundColumn()
        MylabelColumn.HeaderText = Application.Item(Session("Language") & " Cost Center Name")
        MylabelColumn.DataField = "CostCenterName"
        MylabelColumn.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(MylabelColumn)

        MydoubleColumn = New BoundColumn()
        MydoubleColumn.HeaderText = Application.Item(Session("Language") & " Cost Amount")
        MydoubleColumn.DataField = "CostAmount"
        MydoubleColumn.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(MydoubleColumn)

        MystringColumn = New BoundColumn()
        MystringColumn.HeaderText = Application.Item(Session("Language") & " Description")
        MystringColumn.DataField = "Description"
        MystringColumn.ItemStyle.Width = Unit.Pixel(150)
        DataGrid1.Columns.Add(MystringColumn)

        ' Fewer than 20 rows fit on one page of 20, so the index goes back to the first page.
        If TotalRecords < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(TotalRecords) Then
            ' For example, with 45 rows, a page size of 20 and a stored index of 5: 100 >= 45, so
            ' the index becomes 44 \ 20 = 2, the third page. With zero rows, -1 \ 20 truncates to
            ' 0.
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(TotalRecords) - 1) \ DataGrid1.PageSize)
        End If
        DataGrid1.DataSource = objDS.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' For example, page index 2 gives 3 * 20 - 19 = 41. With 5 rows on that page LastRec
            ' is 45, so the label reads "41-45 of 45".
            FirstRec = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            LastRec = FirstRec + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRec & "-" & LastRec & " " & Application.Item(Session("Language") & " Of") & " " & TotalRecords
            NumFoundLabel.ForeColor = Color.White
        End If
        objDA.Dispose()
        myObj = Nothing

        ' This runs after DataBind, so the rows already bound stay as they are. Only the grid's
        ' index is reset to the stored session value, which can differ from the clamped index used
        ' above.
        If Not IsNothing(Session.Item("ChangeFinancePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("ChangeFinancePageIndex")
        End If
PopupExit1:
        Exit Sub
PopupErr1:
        ' Any trapped error sends the browser to the error page with Err.Description in the query
        ' string.
        Response.Redirect("../ErrorPage.aspx?ErrorText=" & Err.Description)
    End Sub
End Class
