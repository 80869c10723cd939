Option Strict Off
Imports System.Data
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Drawing.Color
Imports System.Web.UI.HtmlControls

Partial Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Both LDAP login types swap the passed AgentID for a fixed key of the login type, so every
    ''' LDAP agent or contact is checked against the same permission set. With tracing "False", any
    ''' error jumps to the handler and the function returns its default of False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim oCheckPermissions As Object
        oCheckPermissions = CreateObject("EasyAccess.biz")
        ' The business object decides the permission. It also receives the session's login type,
        ' login ID and session ID on every call, as each EasyAccess.biz call here does.
        CheckPermissions = oCheckPermissions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oCheckPermissions = Nothing
ErrorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Checks the Agents table first and falls back to the LDAPLogin table only when no agent row
    ''' matches. The result is False when neither table has a row, when Status is null, or when
    ''' Status is "Logged Out"; any other status counts as logged in.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Single quotes are doubled so the login ID can sit inside the quoted SQL literal of the
        ' filter strings below.
        Dim AgentIDNoQuotes As String = Replace(Session("LoginID"), "'", "''")

        Dim oRS As Recordset
        Dim oAgents As Object

        oAgents = CreateObject("EasyAccess.biz")
        oRS = oAgents.EAGet("Agents", "Status", "AgentID ='" & AgentIDNoQuotes & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oRS.EOF = True Then
            StillLoggedIn = False
            oRS.Close()
            oAgents = Nothing
            oAgents = CreateObject("EasyAccess.biz")
            ' The first recordset is closed before oRS is reassigned, and the second lookup
            ' matches the same ID against LDAPLoginID.
            oRS = oAgents.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentIDNoQuotes & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRS.EOF = True Then
                StillLoggedIn = False
            Else
                ' An LDAP row with a null Status counts as logged in, while an agent row with a
                ' null Status does not.
                If Not IsDBNull(oRS.Fields("Status").Value) AndAlso oRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            oRS.MoveFirst()
            If IsDBNull(oRS.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If oRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        oRS.Close()
        oAgents = Nothing
ErrorHandler:
        Exit Function
    End Function

    Sub SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoginType") = "Contact" Then
        End If
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The new index is saved in the session so Page_Load can restore it before its own
        ' BindData call on later requests.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SoftwareFinancesPageIndex")
        Session.Add("SoftwareFinancesPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight is a row position within a page, so it is cleared when the page changes,
        ' before it can mark the wrong row.
        Session.Remove("HighlightedSoftwareFinanceID")
        BindData()
ErrorHandler:
        Exit Sub
    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' FinanceID_Click is the CommandName that BindData gives the Finance ID button column.
        If e.CommandName = "FinanceID_Click" Then
            Dim SoftwareFinanceID As String
            SoftwareFinanceID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSoftwareFinanceID")
            ' The row position, not the ID, is stored for highlighting. The DataKeys value becomes
            ' the record lock ID that Page_Load uses to load the entry after the redirect.
            Session.Add("HighlightedSoftwareFinanceID", e.Item.ItemIndex)
            Session.Remove("RecordLockSoftwareFinanceID")
            Session.Add("RecordLockSoftwareFinanceID", SoftwareFinanceID)
            Response.Redirect("SoftwareFinance.aspx")
        End If
ErrorHandler:
        Exit Sub
    End Sub

    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim oFinances As Object
        Dim oRSFinances As Recordset
        Dim oRSSum As Recordset
        Dim sSearchCriteria As String = Session("SoftwareFinanceSearchCriteria")

        oRSFinances = New ADODB.Recordset
        oRSSum = New ADODB.Recordset

        oFinances = CreateObject("EasyAccess.biz")

        ' In this mode the session criteria are replaced by a filter for rows with no FinanceID.
        ' The sum query below uses the same criteria, so the total matches the grid.
        If Session("ShowInDatagrid") = "Available Finances" Then
            sSearchCriteria = "FinanceID = '' or FinanceID is Null"
            oRSFinances = oFinances.EAGet("Finance", "*", sSearchCriteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            oRSFinances = oFinances.EAGet("Finance", "*", sSearchCriteria, 9999, "FinanceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Dim FinanceCount As Object = oRSFinances.RecordCount
        If FinanceCount > 0 Then
            'Get total project cost from the Finances 
            Dim oSum As Object
            oSum = CreateObject("EasyAccess.biz")
            ' The total comes from a separate aggregate query on the same filter. It runs only
            ' when rows exist, so an empty result shows a blank label rather than a null sum.
            oRSSum = oSum.eaget("Finance", "sum(CostAmount) as C1", sSearchCriteria, 9999, "sum(CostAmount)", Session("LoginType"), Session("LoginID"), Session.SessionID)
            SumLabel.Text = "Total Cost is " & oRSSum.Fields("C1").value
            oRSSum.Close()
            oSum = Nothing
        Else
            SumLabel.Text = ""
        End If

        Dim DataAdapter As New OleDb.OleDbDataAdapter
        Dim DataSet As New DataSet
        ' The ADO recordset is copied into an ADO.NET DataTable named "Results" so the DataGrid
        ' can bind to it.
        DataAdapter.Fill(DataSet, oRSFinances, "Results")

        ' Columns are cleared and rebuilt on every bind, so repeated calls do not stack duplicate
        ' columns. Header texts are Application entries keyed by language plus phrase.
        DataGrid1.Columns.Clear()
        Dim SoftwareFinanceID As New ButtonColumn
        SoftwareFinanceID.HeaderText = Application.Item(Session("Language") & " Finance ID")
        SoftwareFinanceID.DataTextField = "FinanceID"
        SoftwareFinanceID.CommandName = "FinanceID_Click"
        SoftwareFinanceID.ItemStyle.ForeColor = System.Drawing.Color.Blue
        SoftwareFinanceID.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(SoftwareFinanceID)

        Dim SoftwareFinanceCostCenterName As New BoundColumn
        SoftwareFinanceCostCenterName.HeaderText = Application.Item(Session("Language") & " Cost Center Name")
        SoftwareFinanceCostCenterName.DataField = "CostCenterName"
        SoftwareFinanceCostCenterName.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(SoftwareFinanceCostCenterName)

        Dim SoftwareFinanceCostAmount As New BoundColumn
        SoftwareFinanceCostAmount.HeaderText = Application.Item(Session("Language") & " Cost Amount")
        SoftwareFinanceCostAmount.DataField = "CostAmount"
        SoftwareFinanceCostAmount.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(SoftwareFinanceCostAmount)

        Dim SoftwareFinanceDescription As New BoundColumn
        SoftwareFinanceDescription.HeaderText = Application.Item(Session("Language") & " Description")
        SoftwareFinanceDescription.DataField = "Description"
        SoftwareFinanceDescription.ItemStyle.Width = Unit.Pixel(150)
        DataGrid1.Columns.Add(SoftwareFinanceDescription)

        ' A result of fewer than 10 rows always starts on the first page.
        If FinanceCount < 10 Then DataGrid1.CurrentPageIndex = 0
        ' A stored page index past the last page moves the grid to the last page that has rows.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(FinanceCount) Then
            ' Example: with PageSize 10, 25 rows and a stored index of 5, 50 >= 25, so the index
            ' becomes 24 \ 10 = 2. With 0 rows, (0 - 1) \ 10 truncates to 0.
            DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(FinanceCount) - 1) \ DataGrid1.PageSize)
        End If
        DataGrid1.DataSource = DataSet.Tables(0)
        DataGrid1.DataBind()

        ' No rows on the bound page hides the grid and the page label and blanks the count text.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim ItemCountStart As Integer
            Dim ItemCountEnd As Integer
            ' Example: on page index 2 the start is 3 * 10 - 9 = 21. With 5 rows on that page, the
            ' end is 21 + 5 - 1 = 25.
            ItemCountStart = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            ItemCountEnd = (ItemCountStart + DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & ItemCountStart & "-" & ItemCountEnd & " " & Application.Item(Session("Language") & " Of") & " " & FinanceCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        DataAdapter.Dispose()
        oFinances = Nothing
' With tracing "False", an error anywhere above lands here and leaves the grid and labels as far
' as they were set.
ErrorHandler:
        Exit Sub
    End Sub

End Class
