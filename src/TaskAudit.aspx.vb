' Code-behind for a web page that lists the audit trail of the task whose ID is held in
' Session("RecordLockTaskID"), with buttons and links that redirect to related task, change,
' profile and console pages. Page_Load turns away contact logins, applies the session locale, sets
' the heading and, on a first non-English load, relabels controls through Translate before calling
' BindData. BindData fetches audit rows from a late-bound COM object as an ADO recordset, copies
' them into a DataSet, rebuilds the grid columns and fills the count and paging labels.
' DataGrid1_Paged reruns BindData for each new page. Most handlers trap errors only when
' Session("Tracing") is "False", jumping to a closing label so the handler ends quietly.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail.MailMessage
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient

Public Class TaskAudit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents AuditLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Has no design-time columns that this code relies on, because BindData clears and rebuilds
    ''' all five columns on every bind.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Change As System.Web.UI.WebControls.Button
    Protected WithEvents Task As System.Web.UI.WebControls.Button
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewTask As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewChange As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The error trap is set only when tracing is the string "False"; with any other value,
        ' errors surface normally. The OnErrorResumeNext label sits at the end of the sub, so a
        ' trapped error simply ends Page_Load.
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        ' Contact-type logins may not view task audits and are sent back to their own console
        ' page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ErrorMessage.Text = ""

        If IsNothing(Session("LCID")) = False Then
            ' A stored LCID of 0 leaves the session culture unchanged; any other value changes how
            ' later dates and numbers are formatted on this page.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If
        If IsNothing(Session("RecordLockTaskID")) = False Then
            ' Labels are looked up in Application state under the session language, a space and an
            ' English phrase, for example "French Audit for Task", with the task ID appended.
            AuditLabel.Text = Application.Item(Session("Language") & " Audit for Task") & " " & Session("RecordLockTaskID")
        Else
            AuditLabel.Text = Application.Item(Session("Language") & " Task Audit")
        End If
        ' Runs only on the first request, so the translated button and link texts must survive
        ' postbacks through control state.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If
        Dim i As Object
        If IsNothing(Session("RecordLockTaskID")) = False Then
            i = Session("RecordLockTaskID")
        End If
        ' With no task ID in session there is nothing to audit, so the grid is never bound.
        If i Is Nothing Then
            Exit Sub
        End If
        ' A task ID of -1 is a marker that shows an expired-license message box through
        ' client-side VBScript instead of loading data.
        If i = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & Chr(34) & "Your current server license has expired. Please contact Sample Vendor Co. sales at 555-0100 or 555-0199 or visit our web site at http://www.vendor.example . " & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        If Not i Is Nothing Then
            BindData()
        End If
OnErrorResumeNext:

    End Sub

    ''' <summary>
    ''' Each caption is the Application entry for the session language plus the English caption; a
    ''' missing entry leaves the control's text empty.
    ''' </summary>
    Private Sub Translate()
        Search.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Change")
        Task.Text = Application.Item(Session("Language") & " Task")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewChange.Text = Application.Item(Session("Language") & " New Change Request")
        CreateNewTask.Text = Application.Item(Session("Language") & " New Task Request")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub
    ''' <summary>
    ''' Abandoning the session before the redirect means a browser Back press cannot reuse the old
    ''' session values.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        'clear the session level so that if there is a back arrow then
        'can't allow timeout on license)
        Session.Abandon()

        'return to login screen
        Response.Redirect("Login.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect(CStr(Session("ConsolePage")))
OnErrorResumeNext:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("ChangeProfile.aspx")
OnErrorResumeNext:
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from a fresh fetch on every page change, because no data is kept between
    ''' requests.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the grid's item command is wired to it elsewhere.
    ''' It reacts only to the command name set on the Field button column in BindData and reads the
    ''' clicked row's data key.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) 'NO HANDLES
        If e.CommandName = "AuditField_Click" Then
            Dim ItemIndex As String
            ItemIndex = CType(DataGrid1.DataKeys.Item(e.Item.ItemIndex), String)
        End If
    End Sub
    ''' <summary>
    ''' Must run after Session("RecordLockTaskID") is set. It fetches every audit row for that task,
    ''' rebuilds the grid and sets the page and count labels.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Dim MyRecordset As New Recordset
        Dim SearchCriteria As String
        If IsNothing(Session("RecordLockTaskID")) = True Then Exit Sub
        ' The numeric check matters because the ID is pasted straight into the criteria text.
        If Not IsNumeric(Session("RecordLockTaskID")) Then Exit Sub
        ' For task 42 this yields: ID = 42 And EAModule = 'Task'.
        SearchCriteria = "ID = " & Session("RecordLockTaskID") & " And EAModule = 'Task'"
        Dim theMaxRows = Session("MaxRows")
        Dim theNumFound As Object
        Dim SortByField = Session("gbl_SortByField")
        Dim SortByOrder = Session("gbl_SortByOrder")
        Dim myBeldaLiaObject As Object
        myBeldaLiaObject = CreateObject("BeldaLia.biz")
        ' Asks for all columns of Audit rows matching the criteria, up to 9999 rows, newest first,
        ' passing the caller's login type, login ID and session ID. The result comes back as an
        ' ADO recordset.
        theNumFound = myBeldaLiaObject.EAGet("Audit", "*", SearchCriteria, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyRecordset = theNumFound
        ' theNumFound is reused: it first held the recordset and now holds the total row count
        ' shown in the "of N" label.
        theNumFound = MyRecordset.RecordCount

        Dim MyDataAdapter As New OleDb.OleDbDataAdapter
        Dim MyDataSet As New DataSet

        ' This Fill overload copies the ADO recordset's rows into a DataTable named "Results",
        ' which becomes Tables(0) at the bind below.
        MyDataAdapter.Fill(MyDataSet, MyRecordset, "Results")

        ' Without clearing, each postback or page change would append another set of the same five
        ' columns.
        DataGrid1.Columns.Clear()



        Dim myButtonColumn As New ButtonColumn
        myButtonColumn.HeaderText = Application.Item(Session("Language") & " Field")
        myButtonColumn.DataTextField = "AuditField"
        ' This command name is the one DataGrid1_Click tests for.
        myButtonColumn.CommandName = "AuditField_Click"
        myButtonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(myButtonColumn)


        Dim myAgentColumn As New BoundColumn
        myAgentColumn.HeaderText = Application.Item(Session("Language") & " Agent")
        myAgentColumn.DataField = "AgentID"
        DataGrid1.Columns.Add(myAgentColumn)

        Dim myBeforeValueColumn As New BoundColumn
        myBeforeValueColumn.HeaderText = Application.Item(Session("Language") & " Before Value")
        myBeforeValueColumn.DataField = "BeforeValue"
        DataGrid1.Columns.Add(myBeforeValueColumn)

        Dim myAfterValueColumn As New BoundColumn
        myAfterValueColumn.HeaderText = Application.Item(Session("Language") & " AfterValue")
        myAfterValueColumn.DataField = "AfterValue"
        DataGrid1.Columns.Add(myAfterValueColumn)

        Dim myAuditDateColumn As New BoundColumn
        myAuditDateColumn.HeaderText = Application.Item(Session("Language") & " AuditDate")
        myAuditDateColumn.DataField = "AuditDate"
        DataGrid1.Columns.Add(myAuditDateColumn)

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()
        ' An empty result hides the grid and its page label and shows a "no audit records" message
        ' instead.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' Criteria starting with "1=2" mark a search that should match nothing, so no message
            ' is shown at all.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Audit Records for Task") & " " & Session("RecordLockTaskID")
                NumFoundLabel.ForeColor = White
            End If

        Else
            ' CurrentPageIndex is zero-based, so the first page shows as page 1 of PageCount.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White
            DataGrid1.Visible = True
            ' Converts the page index to the number of the first row shown, counting 20 rows per
            ' page. For page index 2: (3 * 20) - 19 = 41.
            Dim CurrentIndex As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            ' The last row shown is the first plus the rows on this page minus one. For 7 rows on
            ' that page, the label reads 41-47.
            Dim CurrentIndex1 As Integer = CurrentIndex + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CurrentIndex & "-" & CurrentIndex1 & " " & Application.Item(Session("Language") & " Of") & " " & theNumFound
            NumFoundLabel.ForeColor = White
        End If
        MyDataAdapter.Dispose()
        ' Drops the reference to the COM object once binding is done.
        myBeldaLiaObject = Nothing
OnErrorResumeNext:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("ChangePassword.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("TaskAssociations.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("TaskAttachments.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        ' Reloads this same page as a fresh request rather than a postback, so Translate runs
        ' again for non-English users.
        Response.Redirect("TaskAudit.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("TaskSearch.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("TaskChange.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("Task.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("TaskWorklog.aspx")
OnErrorResumeNext:
    End Sub
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        Response.Redirect("ChangeConsole.aspx")
OnErrorResumeNext:
    End Sub


    Private Sub CreateNewChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreateNewChange.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        ' Removing before adding leaves a single StartNewChange entry holding the string "True"
        ' for the page being redirected to.
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
OnErrorResumeNext:
    End Sub

    Private Sub CreateNewTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreateNewTask.Click
        If Session("Tracing") = "False" Then
            On Error GoTo OnErrorResumeNext
        End If
        ' Same pattern as CreateNewChange_Click: sets StartNewTask to "True" before opening the
        ' task page.
        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")
OnErrorResumeNext:
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one sets no error trap, so a failure here is never silenced
    ''' by the tracing setting.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
