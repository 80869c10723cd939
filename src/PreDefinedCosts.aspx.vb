' Lists predefined cost records in a paged grid and shows the fields of one chosen record in the
' form above it. Page_Load turns away contact logins and remembers the referring page for GoBack.
' If a record key is held in session, it loads that record through the EasyAccess.biz component
' into the form controls. BindData then fetches every record, copies it into a DataSet, rebuilds
' the grid columns and sets the page and count labels. Clicking an ID saves the key, row index and
' grid page in session and reloads this page, so the next load fills the form and restores the
' highlight; the other handlers are navigation redirects, some setting session flags first.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Data.OleDb

Public Class PreDefinedCosts
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' When Tracing is "False", any runtime error jumps to Leave and the rest of the load is
        ' skipped without a message; otherwise errors propagate.
        If Session.Item("Tracing") = "False" Then On Error GoTo Leave

        ' Contact and LDAP-Contact logins are sent to their console page, so only other login
        ' types reach the rest of this page.
        If Session.Item("LoginType") = "Contact" or Session.item("LoginType")="LDAP-Contact" Then Response.Redirect(Session.Item("ConsolePage"))
        ErrorMessage.Text=""

        'The Following Code was added for the navigation Bar

        If Page.IsPostBack = False Then
            ' LastPage is cleared first so a visit without a referrer leaves no stale target for
            ' GoBack. A visit referred by this page itself keeps the earlier target.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage",Request.UrlReferrer.ToString)
            End If
        End If

        Dim objRecordset As ADODB.Recordset
        Dim objBizObject As Object
        Dim my_str As String
        Dim str As Object
        objRecordset = New ADODB.Recordset
        Dim retval As Object

        ' The key is set by DataGrid1_Click; the form is filled only on a non-postback load, so
        ' edits typed into the form are not overwritten on postback.
        str = Session.Item("RecordLockPreDefinedCostID")

        If Not str Is Nothing And Page.IsPostBack = False Then
            ' Single quotes in the key are doubled so the value stays inside the quoted literal of
            ' the filter, e.g. O'Neil becomes 'O''Neil'.
            my_str = "PreDefinedCostID = '" & Replace(CStr(str), "'", "''") & "'"

            objBizObject = CreateObject("EasyAccess.biz")
            ' BindData calls EAGet in the same shape with "1=1" and 1000 in the filter and count
            ' positions; here the filter names a single key.
            retval = objBizObject.EAGet("PreDefinedCost", "*", my_str, 200, "PreDefinedCostID Asc",Session.Item("LoginType"),Session.Item("LoginID"),Session.SessionID)
            objRecordset = retval

            ' If no record matches, the form keeps whatever the controls already hold.
            If objRecordset.EOF <> True Then
                ' Each field is copied only when not DBNull, since CStr on a DBNull value would
                ' raise an error.
                If IsDBNull(objRecordset.Fields("CostCategory").Value) <> True Then
                    CostCategory.Text = CStr(objRecordset.Fields("CostCategory").Value)
                End If

                If IsDBNull(objRecordset.Fields("CostType").Value) <> True Then
                    CostType.Text = CStr(objRecordset.Fields("CostType").Value)
                End If

                If IsDBNull(objRecordset.Fields("CostClass").Value) <> True Then
                    CostClass.Text = CStr(objRecordset.Fields("CostClass").Value)
                End If

                If IsDBNull(objRecordset.Fields("CostCenter").Value) <> True Then
                    CostCenter.Text = CStr(objRecordset.Fields("CostCenter").Value)
                End If

                If IsDBNull(objRecordset.Fields("BudgetCode").Value) <> True Then
                    BudgetCode.Text = CStr(objRecordset.Fields("BudgetCode").Value)
                End If

                If IsDBNull(objRecordset.Fields("AccountingCode").Value) <> True Then
                    AccountingCode.Text = CStr(objRecordset.Fields("AccountingCode").Value)
                End If
                If IsDBNull(objRecordset.Fields("Rate").Value) <> True Then
                    Rate.Text = CStr(objRecordset.Fields("Rate").Value)
                End If

                If IsDBNull(objRecordset.Fields("UnitType").Value) <> True Then
                    UnitType.Text = CStr(objRecordset.Fields("UnitType").Value)
                End If

                If IsDBNull(objRecordset.Fields("Cost").Value) <> True Then
                    Cost.Text = CStr(objRecordset.Fields("Cost").Value)
                End If

                If IsDBNull(objRecordset.Fields("Description").Value) <> True Then
                    Description.Text = CStr(objRecordset.Fields("Description").Value)
                End If

                If IsDBNull(objRecordset.Fields("Enabled").Value) <> True Then
                    ' Any non-null value other than the exact string "TRUE" selects the second
                    ' item.
                    If objRecordset.Fields("Enabled").Value = "TRUE" Then Enabled.SelectedIndex = 0 Else Enabled.SelectedIndex = 1
                End If
            End If
            ' The recordset is closed inside the If because it is opened only in this branch.
            objRecordset.Close()
            objBizObject = Nothing
        End If

        ' Restores the grid page saved by DataGrid1_Click before binding, so the highlighted row
        ' index refers to the same page it was clicked on.
        If Page.IsPostBack = False And IsNothing(Session.Item("HighlightedPreDefinedCostPage")) = False Then DataGrid1.CurrentPageIndex = Session.Item("HighlightedPreDefinedCostPage")
        ' BindData runs on every load, postbacks included, so the grid and its columns are rebuilt
        ' each time.
        BindData()

        ' Highlighting must follow BindData because SelectedItem exists only once items are bound.
        ' The bound check skips an index that is past the rows now shown, e.g. a saved index of 5
        ' on a page with 3 rows.
        If IsNothing(Session.Item("HighlightedPreDefinedCostID")) = False AndAlso CInt(Session.Item("HighlightedPreDefinedCostID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session.Item("HighlightedPreDefinedCostID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        Leave:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        ' Any error during the redirect jumps to the end of the sub and is dropped.
        On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

        ErrorHandler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Clears the flag, then stores "True" before going to the search page.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Clears the flag, then stores "True" before going to the search page.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' Clears the flag, then stores "True" before opening the incident page.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click

        ' With no stored referrer the click does nothing and the page stays.
        If IsNothing(Session.Item("LastPage")) = False Then Response.Redirect(Session.Item("LastPage"))

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrorHandler

        ' The session is abandoned before the redirect, so the login page starts without this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")

        ErrorHandler:
    End Sub

    Private Sub PreDefinedApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedApprovalsButton.Click
        Response.Redirect("PreDefinedApprovals.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licensing.Click
        Response.Redirect("PreDefinedRiskLevel.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new index is set before BindData so the rebind shows the requested page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub


    ''' <summary>
    ''' This stores the clicked row's key, its index on the page and the grid page, then redirects back here. The
    ''' redirect makes the next load a non-postback, so Page_Load fills the form from
    ''' RecordLockPreDefinedCostID.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        ' Only the ID button column carries this command name; other item commands are ignored.
        If e.CommandName = "PreDefinedCostID_Click" Then
            Dim retd As String
            ' ItemIndex is the row's position on the current page, not in the whole result, which
            ' is why the page index is saved too.
            retd = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockPreDefinedCostID")
            Session.Add("RecordLockPreDefinedCostID", retd)
            Session.Remove("HighlightedPreDefinedCostID")
            Session.Add("HighlightedPreDefinedCostID", e.Item.ItemIndex)
            Session.Remove("HighlightedPreDefinedCostPage")
            Session.Add("HighlightedPreDefinedCostPage", DataGrid1.CurrentPageIndex)
            Response.Redirect("PreDefinedCosts.aspx")
        End If
    End Sub

    Sub BindData()
        If Session.Item("Tracing") = "False" Then On Error GoTo Leave

        Dim objBizObject As Object
        Dim myCommand As OleDbDataAdapter
        Dim myDataset As DataSet
        Dim objRecordset As ADODB.Recordset
        objRecordset = New ADODB.Recordset
        Dim retval As Object

        objBizObject = CreateObject("EasyAccess.biz")
        ' Asks for all records ("1=1") in descending key order, with 1000 in the count position.
        retval = objBizObject.EAGet("PreDefinedCost", "*", "1=1", 1000, "PreDefinedCostID Desc",Session.Item("LoginType"),Session.Item("LoginID"),Session.SessionID)
        Dim nNumRecs
        objRecordset = retval
        ' The recordset's count feeds the "of N" total shown in NumFoundLabel.
        nNumRecs = objRecordset.RecordCount

        myCommand = New OleDbDataAdapter()
        myDataset = New DataSet()
        ' Copies the ADO recordset into a DataTable named "Results" so the grid can bind to it.
        myCommand.Fill(myDataset, objRecordset, "Results")

        Dim b As ButtonColumn
        Dim col0, col1, col2, col3 As BoundColumn

        ' Columns are cleared first because BindData runs on every load and paging; without this
        ' each call would append another full set of columns.
        DataGrid1.Columns.Clear()


        ' The ID column is a button column whose command name DataGrid1_Click matches.
        b = New ButtonColumn
        b.headerText = "ID"
        b.DataTextField = "PreDefinedCostID"
        b.CommandName = "PreDefinedCostID_Click"
        b.itemstyle.ForeColor = System.Drawing.Color.Blue
        b.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(10)
        DataGrid1.Columns.Add(b)

        col1 = New BoundColumn
        col1.HeaderText = "Category"
        col1.DataField = "CostCategory"
        col1.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(150)
        DataGrid1.Columns.Add(col1)

        col2 = New BoundColumn
        col2.HeaderText = "Type"
        col2.DataField = "CostType"
        col2.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(col2)

        col3 = New BoundColumn
        col3.HeaderText = "Class"
        col3.DataField = "CostClass"
        col3.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(70)
        DataGrid1.Columns.Add(col3)

        col0 = New BoundColumn
        col0.HeaderText = "Center"
        col0.DataField = "CostCenter"
        col0.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(120)
        DataGrid1.Columns.Add(col0)

        ' Tables(0) is the "Results" table filled above, the only table in this DataSet.
        DataGrid1.DataSource = myDataset.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. The text stays empty when the stored
        ' search criteria begin with "1=2".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Pre Defined Costs found."
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so 1 is added for display.
            PageLabel1.Text = "Viewing Page " & (DataGrid1.CurrentPageIndex + 1) & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            ' The first row number assumes 20 rows per page. On page index 2 with 7 rows, y = 3 *
            ' 20 - 19 = 41 and z = 41 + 7 - 1 = 47.
            Dim y As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim z As Integer = y + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & y & "-" & z & " of " & nNumRecs & " Pre Defined Costs Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ' Releases the adapter and the business object reference; the recordset from this call is
        ' not closed here.
        myCommand.Dispose()
        objBizObject = Nothing
        Leave:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console page is taken from session, the same value used to redirect contact logins
        ' in Page_Load.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
