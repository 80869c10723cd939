' Shows the audit history of the current problem record in a paged grid, and gives the menu
' buttons that move to the other problem pages and consoles. Page_Load checks the login type and
' locale, translates the captions and picks the heading. It then reads
' Session("RecordLockProblemID") to decide whether to exit, warn that the license has expired, or
' call BindData. BindData gets audit rows from a COM object through an ADO recordset and copies
' them into a DataSet. It then rebuilds the grid columns and writes the page and row-range labels.
' Session values carry the language, the problem id and the tracing flag from page to page.
Imports System.Web.UI.WebControls

Public Class ProblemAudit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on Init, before Page_Load, so the designer setup is done before any session logic.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Tracing is "False", any runtime error jumps to the errorhandler label at the end,
        ' so the page finishes with no exception shown. Any other value leaves errors unhandled,
        ' so they surface while tracing.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        'prevent out of studio login
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact and LDAP-Contact logins are sent back to their console page, so only studio
            ' users reach this page.
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped, which leaves the session culture at its default.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If

        ErrorMessage.Text = ""
        ' Captions are looked up in Application state under keys made of the language and a
        ' phrase. For example, "French" gives the key "French Search". English skips the lookup
        ' and keeps the markup text.
        If Session("Language") <> "English" Then Translate()

        If Not IsNothing(Session("CurrentProblem")) Then
            ' When a current problem is known, its id follows the translated heading, for example
            ' "Audit for Problem 42".
            AuditLabel.Text = Application(Session("Language") & " Audit for Problem") & " " & Session("CurrentProblem")
        Else
            AuditLabel.Text = Application(Session("Language") & " Problem Audit")
        End If

        Dim recordlockProblemid
        If Not IsNothing(Session("RecordLockProblemID")) Then
            recordlockProblemid = Session("RecordLockProblemID")
        End If

        ' Without a record-lock id there is no problem to audit, so the page keeps its heading and
        ' shows no grid.
        If recordlockProblemid Is Nothing Then
            Exit Sub
        End If

        ' A value of -1 does not mean a real problem id. It makes the label write a client-side
        ' VBScript MsgBox block, and no data is bound.
        If recordlockProblemid = -1 Then       'license expired
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not recordlockProblemid Is Nothing Then
            ' BindData runs on every load, postbacks included. A page-change postback then binds a
            ' second time with the new page index.
            BindData()
        End If

        errorhandler:
    End Sub

    Private Sub Translate()
        Search.Text = Application(Session("Language") & " Search")
        Problem.Text = Application(Session("Language") & " Problem")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Resolution.Text = Application(Session("Language") & " Resolution")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Finances.Text = Application(Session("Language") & " Finances")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        CreateNewProblem.Text = Application(Session("Language") & " New Problem Request")
        CreateNewIncident.Text = Application(Session("Language") & " New Incident Request")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' The session is abandoned before the redirect, so the login page starts with a new, empty
        ' session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        errorhandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ChangeProfile.aspx")
        errorhandler:
    End Sub

    ''' <summary>
    ''' The new index must be set before BindData, because binding builds the visible page from
    ''' CurrentPageIndex.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal Sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "AuditField_Click" Then
            ' Reads the data key of the clicked row by its item index within the current page.
            Dim auditKey As String = DataGrid1.DataKeys(e.Item.ItemIndex)
        End If
    End Sub

    ''' <summary>
    ''' Loads all audit rows for the record-locked problem and binds them to DataGrid1. Page_Load
    ''' and DataGrid1_Paged both rely on it to rebuild the columns and the count labels each time.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim objDataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As DataSet

        Dim rs As New ADODB.Recordset

        Dim recordlockProblemid As Object = Session("RecordLockProblemID")
        ' Same guard as Page_Load, because the paging handler can call this method directly.
        If recordlockProblemid Is Nothing Then
            Exit Sub
        End If


        ' Builds the filter by text. For example, id 42 gives "ID = 42 And EAModule = 'Problem'",
        ' which limits the rows to the Problem module.
        Dim criteria As String = "ID = " & recordlockProblemid & " And EAModule = 'Problem'"
        Dim maxRecords As Object = Session("MaxRows")
        Dim sortby As Object = Session("gbl_SortByField")
        Dim sortorder As Object = Session("gbl_SortByOrder")
        Dim EA As Object
        EA = CreateObject("EasyAccess.biz")

        ' Asks the COM object for every field of the Audit rows matching the criteria, ordered by
        ' the "AuditDate Desc" argument, with the caller's login type, login id and session id.
        rs = EA.EAGet("Audit", "*", criteria, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The full record count is kept here, because after paging the grid only holds the current
        ' page; it becomes the "of N" total.
        Dim itemp As Object = rs.RecordCount
        objDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        objDataSet = New DataSet

        ' Copies the ADO recordset into a DataTable named "Results", which is the first table in
        ' the DataSet.
        objDataAdapter.Fill(objDataSet, rs, "Results")

        ' Columns are cleared before they are added. Otherwise the second bind in a postback would
        ' add each column again.
        DataGrid1.Columns.Clear()
        ' The field column is a button column with the command name "AuditField_Click", so
        ' clicking it raises an item command that DataGrid1_Click can tell apart.
        Dim AuditFieldColumn As New ButtonColumn
        AuditFieldColumn.HeaderText = Application(Session("Language") & " Field")
        AuditFieldColumn.DataTextField = "AuditField"
        AuditFieldColumn.CommandName = "AuditField_Click"
        AuditFieldColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue

        DataGrid1.Columns.Add(AuditFieldColumn)


        Dim AgentIDColumn As New BoundColumn
        AgentIDColumn.HeaderText = Application(Session("Language") & " Agent")
        AgentIDColumn.DataField = "AgentID"
        DataGrid1.Columns.Add(AgentIDColumn)

        Dim BeforeValueColumn As New BoundColumn
        BeforeValueColumn.HeaderText = Application(Session("Language") & " Before Value")
        BeforeValueColumn.DataField = "BeforeValue"
        DataGrid1.Columns.Add(BeforeValueColumn)

        Dim AfterValueColumn As New BoundColumn
        AfterValueColumn.HeaderText = Application(Session("Language") & " AfterValue")
        AfterValueColumn.DataField = "AfterValue"
        DataGrid1.Columns.Add(AfterValueColumn)

        Dim AuditDateColumn As New BoundColumn
        AuditDateColumn.HeaderText = Application(Session("Language") & " AuditDate")
        AuditDateColumn.DataField = "AuditDate"
        DataGrid1.Columns.Add(AuditDateColumn)

        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()


        ' No rows hides the grid and its page label. The message is left blank when the stored
        ' search criteria start with "1=2"; otherwise it shows "No Search Results".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' CurrentPageIndex starts at 0, so it is shifted by one for display. For example,
            ' index 0 of 3 pages reads "Viewing Page 1 Of 3".
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            Dim SearchStart As Integer = DataGrid1.CurrentPageIndex + 1
            ' Works out the first row number on the basis of 20 rows per page. For example, index
            ' 2 gives 3*20-19 = 41; with 15 items on that page the end is 41+15-1 = 55, giving
            ' "Displaying 41-55 Of" the total.
            SearchStart = (SearchStart * 20) - 19
            Dim SearchEnd As Integer = SearchStart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & SearchStart & "-" & SearchEnd & " " & Application(Session("Language") & " Of") & " " & itemp

            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        ' Releases the adapter and the COM reference once binding is done. An error earlier in the
        ' method jumps past these lines when tracing is off.
        objDataAdapter.Dispose()
        EA = Nothing

        errorhandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ChangePassword.aspx")
        errorhandler:
    End Sub


#Region " Menu Routines "

    Private Sub Finances_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemFinance.aspx")
        errorhandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemAssociations.aspx")
        errorhandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemAttachments.aspx")
        errorhandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' Points to this same page, so clicking Audit reloads the grid from the current session
        ' state.
        Response.Redirect("ProblemAudit.aspx")
        errorhandler:
    End Sub

    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemSearch.aspx")
        errorhandler:
    End Sub

    Private Sub Change_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("Change.aspx")
        errorhandler:
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemImpactedAreas.aspx")
        errorhandler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemWorklog.aspx")
        errorhandler:
    End Sub


    Private Sub Problem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Problem.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("Problem.aspx")
        errorhandler:
    End Sub

    Private Sub Resolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("ProblemResolution.aspx")
        errorhandler:
    End Sub


    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Response.Redirect("IncidentConsole.aspx")
        errorhandler:
    End Sub

    Private Sub CreateNewProblem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewProblem.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' Resets the StartNewProblem session flag to "True" just before the redirect, so
        ' Problem.aspx can read it on arrival.
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")
        errorhandler:
    End Sub

    Private Sub CreateNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' Sets the StartNewIncident flag the same way before going to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
        errorhandler:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Unlike most menu handlers, this one sets no error trap, so a redirect failure is not
        ' sent to an errorhandler label.
        Response.Redirect("HelpConsole.aspx")
    End Sub

#End Region

End Class
