Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Partial Public Class AssetFinance
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Resets the form to a blank new-record state. It also resets the paging session keys, so the
    ''' next load starts on the first grid page with no highlighted row and no locked finance
    ''' record.
    ''' </summary>
    Private Sub Clear_Info()
        ClearDirtyData()
        Session.Remove("HighlightedAssetFinanceID")
        Session.Remove("AssetFinancePageIndex")
        Session.Remove("RecordLockAssetFinanceID")
        ' Page_Load copies this stored index into the grid before BindData, so storing 0 here
        ' keeps later postbacks on the first page, not just this request.
        Session.Add("AssetFinancePageIndex", 0)
        Me.DataGrid1.CurrentPageIndex = 0

        PONumber.Text = ""
        PurchaseDate.Text = ""
        ProjectNumber.Text = ""
        InvoiceNumber.Text = ""
        ' Items(0) is the blank entry that Page_Load adds first to each list. Blanking its text
        ' and selecting it shows an empty choice. This raises an error if the list has no items.
        CostCategory.Items(0).Text = ""
        CostCategory.SelectedIndex = 0
        Description.Text = ""
        CostCenterCode.Items(0).Text = ""
        CostCenterCode.SelectedIndex = 0
        BudgetCode.Items(0).Text = ""
        BudgetCode.SelectedIndex = 0
        AccountingCode.Items(0).Text = ""
        AccountingCode.SelectedIndex = 0
        CostTerm.Items(0).Text = ""
        CostTerm.SelectedIndex = 0
        CostType.Items(0).Text = ""
        CostType.SelectedIndex = 0
        UnitPrice.Text = ""
        SalesTax.Text = ""
        Currency.Text = ""
        CostCenterName.Items(0).Text = ""
        CostCenterName.SelectedIndex = 0
        CostDate.Text = ""
        CostAmount.Text = ""
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""

        ' The button labels are looked up in the application dictionary under the language name
        ' followed by the phrase, for example "English Save".
        SaveFinance.Text = Application(Session("Language") & " Save")
        RemoveFinance.Enabled = False
        RemoveFinance.Text = Application(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
        SaveFinance.Text = Application(Session("Language") & " Save")

    End Sub

    ''' <summary>
    ''' With tracing off, any error jumps to Err_Handler and the function returns its default,
    ''' False. Otherwise it returns whatever the EasyAccess.biz CheckPermissions call answers.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        'Place holder for permission checking
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' For LDAP logins the individual ID is replaced by the login type name, so those users are
        ' checked under that shared agent ID.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim rtn As Boolean
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        rtn = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = rtn
        obj = Nothing
        Exit Function

Err_Handler:

    End Function

    ''' <summary>
    ''' Any trapped error returns the default, False. The user counts as logged in only when a
    ''' matching row's Status is not "Logged Out".
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim NewID As String
        ' Single quotes are doubled so the ID can sit inside the quoted literal of the filter
        ' text.
        NewID = Replace(Session("LoginID"), "'", "''")

        'The class variables are saved in the Application_Error global.asax 
        'If EA.biz has terminated, re-create it/them to maintain current user session
        '***********************************************************
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        'check if this Agents Status is still Logged In (Logged in or logged out)
        Dim rs As ADODB.Recordset
        ' The Agents table is checked first. Only when it has no row for this ID is the LDAPLogin
        ' table tried.
        rs = bizObject.EAGet("Agents", "Status", "AgentID ='" & NewID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            StillLoggedIn = False
            ' This recordset is closed before the variable is reused for the LDAP query. The Close
            ' near the end of the function then closes whichever recordset is current.
            rs.Close()
            'There were no records for this id in the Agents table, 
            'then may it is one of LDAP users in the LDAPLogin table
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & NewID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' In the LDAP branch a DBNull Status falls through to True. In the Agents branch
            ' below, a DBNull Status gives False.
            If rs.EOF Then
                'The user is really logged out 
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                'The user is really logged out 
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                'The user is really logged out 
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                'The user is really logged out
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If

        End If
        rs.Close()
        bizObject = Nothing
        Exit Function

Err_Handler:

    End Function


    '**********************************************
    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim LoginType As String
        LoginType = Session("LoginType")
        If Session("LoginType") = "Contact" Then LoginType = Session("LoginType")
        ' Quotes are doubled as in StillLoggedIn. The three checks run in the order Read, Create,
        ' Delete, all for the Asset module.
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")

Err_Handler:
    End Function

#End Region


    ''' <summary>
    ''' The new index is saved in the session so Page_Load restores it on later postbacks. The
    ''' highlight is cleared because it stores a row position within a page, which would point at a
    ''' different record on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AssetFinancePageIndex")
        Session.Add("AssetFinancePageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedAssetFinanceID")
        BindData()

    End Sub

    ''' <summary>
    ''' The grid rows and the total use separate filters. The rows come from the ShowInDatagrid
    ''' mode, while the total uses the session search criterion.
    ''' </summary>
    Public Sub BindData()
        'Bind data grid
        Dim SQLString As String
        Dim dS As New DataSet

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        'Set by calling page
        SQLString = Session("AssetFinanceSearchCriteria")

        Dim col1 As System.Web.UI.WebControls.BoundColumn
        Dim col2 As System.Web.UI.WebControls.BoundColumn
        Dim col3 As System.Web.UI.WebControls.BoundColumn
        Dim col4 As System.Web.UI.WebControls.BoundColumn
        Dim col5 As System.Web.UI.WebControls.ButtonColumn
        Dim rs1 As New ADODB.Recordset
        Dim obj As Object
        Dim obj1 As Object

        obj = CreateObject("BizClass.NET")
        If Session("ShowInDatagrid") = "Available Finances" Then
            ' "Available Finances" lists finance rows whose FinanceID is empty or null. Any other
            ' mode lists the rows for the locked asset.
            dS = obj.EAGet("Finance", "*", "FinanceID = '' or FinanceID is Null", 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            dS = obj.EAGet("Finance", "*", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Dim Count As Object
        Count = dS.Tables(0).Rows.Count
        'update the total cost by getting it from the recordset

        If Count > 0 Then
            obj1 = CreateObject("EasyAccess.biz")
            ' The sum is fetched only when the grid has rows, so an empty result leaves the label
            ' blank instead of showing an empty total.
            rs1 = obj1.eaget("Finance", "sum(CostAmount) as C1", SQLString, 9999, "sum(CostAmount)", Session("LoginType"), Session("LoginID"), Session.SessionID)

            SumLabel.Text = "Total Cost is " & rs1.Fields("C1").Value
            rs1.Close()
            obj1 = Nothing
        Else
            SumLabel.Text = ""
        End If
        ' Columns are cleared and rebuilt on every bind, so they never stack up across postbacks.
        ' The FinanceID button column comes first and raises the FinanceID_Click command.
        DataGrid1.Columns.Clear()

        col5 = New System.Web.UI.WebControls.ButtonColumn
        col5.HeaderText = Application(Session("Language") & " Finance ID")
        col5.DataTextField = "FinanceID"
        col5.CommandName = "FinanceID_Click"
        col5.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(col5)

        col3 = New System.Web.UI.WebControls.BoundColumn
        col3.HeaderText = Application(Session("Language") & " Cost Center Code")
        col3.DataField = "CostCenterCode"
        DataGrid1.Columns.Add(col3)

        col4 = New System.Web.UI.WebControls.BoundColumn
        col4.HeaderText = Application(Session("Language") & " Cost Center Name")
        col4.DataField = "CostCenterName"
        DataGrid1.Columns.Add(col4)

        col2 = New System.Web.UI.WebControls.BoundColumn
        col2.HeaderText = Application(Session("Language") & " Cost Amount")
        col2.DataField = "CostAmount"
        DataGrid1.Columns.Add(col2)

        col1 = New System.Web.UI.WebControls.BoundColumn
        col1.HeaderText = Application(Session("Language") & " Description")
        col1.DataField = "Description"
        DataGrid1.Columns.Add(col1)

        ' Fewer than 10 rows fit on the first page under the 10-per-page arithmetic below.
        ' Resetting to page 0 avoids binding a page index that no longer exists.
        If Count < 10 Then DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataSource = dS.Tables(0)
        DataGrid1.DataBind()

        Dim CP As Integer
        Dim Start As Integer
        Dim TillEnd As Integer
        'set the start and tillend depending on currentpageindex,

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & CStr(DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            CP = DataGrid1.CurrentPageIndex + 1
            ' For example, on the third page with 4 rows: CP = 3, Start = 3*10-9 = 21, and TillEnd
            ' = 21+4-1 = 24. The label then reads "Displaying 21-24 Of" followed by the total row
            ' count.
            Start = CP * 10 - 9
            TillEnd = Start + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & Start & "-" & TillEnd & " " & Application(Session("Language") & " Of") & " " & Count
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        dS.Dispose()
        obj = Nothing

' A normal run also falls through to this label, so an error and a success both end here.
Err_Handler:

    End Sub


End Class
