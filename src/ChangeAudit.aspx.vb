' Shows the audit history of the change whose id is held in the session under RecordLockChangeID,
' plus navigation buttons that show how many worklogs, impacted areas, tasks, approvals, finances,
' associations, attachments, audits and request fields that change has. Page_Load sends contact
' logins away, applies the session locale and translates labels on first load. It then fills the
' counters through repeated late-bound EAGet calls on a BizClass.NET object and calls BindData to
' fill the audit grid. BindData rebuilds the grid columns on every call, and the paging handler
' calls it again, so the session id must still be set on postbacks. The other click handlers each
' redirect to a sibling page, and two of them first set a session flag.
Imports System.Configuration.ConfigurationManager
Imports System.Drawing
Imports System.Web.UI.WebControls


''' <summary>
''' State carried between requests comes from Session and Application. This includes the change id,
''' login type and id, language, locale, console page and search criteria.
''' </summary>
Public Class ChangeAudit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The order matters. The redirect and locale come first, then translation, the first set of
    ''' counters, the expiry check, grid binding, and finally the translated counters.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
' Any runtime error jumps to cmd_Error, which goes to cmd_End and leaves the sub. A failed lookup
' therefore stops all later counters and the grid binding, and controls keep whatever text they
' had reached.
On Error GoTo cmd_Error

        ' ChangeID stays Nothing when the session holds no change id. The -1 test and the BindData
        ' test below both depend on that.
        Dim ChangeID As Object


        ' Contact logins are sent to their own console page. Response.Redirect ends the request
        ' here, so none of the code below runs for them.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' The locale is applied only when one is stored and it is not zero, so dates and numbers
        ' in the grid follow the user's locale. A zero or missing value keeps the server default.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Button and label texts are kept in view state. Translating only on the first load is
        ' enough for later postbacks to keep the translated text.
        If Session("Language") <> "English" Then
            If IsPostBack = False Then
                Translate()
            End If
        End If

        If Not IsNothing(Session("RecordLockChangeID")) Then
            ' Translations live in Application, keyed by language name, a space and the English
            ' phrase. For example, with Language "French" and id 42 the label becomes the "French
            ' Audit for Change" entry followed by " 42".
            AuditLabel.Text = Application.Item(Session("Language") & " Audit for Change") & " " & Session("RecordLockChangeID")
        Else
            AuditLabel.Text = Application.Item(Session("Language") & " Change Audit")
        End If


        If Not IsNothing(Session("RecordLockChangeID")) Then
            ChangeID = Session("RecordLockChangeID")
        End If

        Dim MyDataset As New DataSet
        Dim MyValue As Object
        Dim MyBiz As Object

        ' Each counter block creates a fresh BizClass.NET object by ProgID. It calls EAGet with
        ' table, key column, filter, a 999 row argument, sort order and the caller's login
        ' details, then casts the result to a DataSet. Only the row count of its first table is
        ' used.
        MyBiz = CreateObject("BizClass.NET")

        MyValue = MyBiz.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        ' Zero rows leave the button text as the designer or Translate set it. One row gives the
        ' singular noun and more rows the plural, with the text turned bold and dark blue. For
        ' example, 3 worklog rows give "3 Worklogs".
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = MyDataset.Tables(0).Rows.Count & " Worklog"
            Else
                Worklogs.Text = MyDataset.Tables(0).Rows.Count & " Worklogs"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Impacted Areas, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        ' Child records are linked generically by a module name plus the owning record's id. So
        ' the filter for change 42 reads "EAModule = 'Change' and EAModuleID = 42".
        MyValue = MyBiz.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = MyDataset.Tables(0).Rows.Count & " Impacted Area"
            Else
                ImpactedAreas.Text = MyDataset.Tables(0).Rows.Count & " Impacted Areas"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Tasks, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Task.ForeColor = Color.DarkBlue
            Task.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Task.Text = MyDataset.Tables(0).Rows.Count & " Task"
            Else
                Task.Text = MyDataset.Tables(0).Rows.Count & " Tasks"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Approvals, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Color.DarkBlue
            Approvals.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Approvals.Text = MyDataset.Tables(0).Rows.Count & " Approval"
            Else
                Approvals.Text = MyDataset.Tables(0).Rows.Count & " Approvals"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Finances, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Finances.ForeColor = Color.DarkBlue
            Finances.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Finances.Text = MyDataset.Tables(0).Rows.Count & " Finance"
            Else
                Finances.Text = MyDataset.Tables(0).Rows.Count & " Finances"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Associations, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Association", "AssociationID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Associations.Text = MyDataset.Tables(0).Rows.Count & " Association"
            Else
                Associations.Text = MyDataset.Tables(0).Rows.Count & " Associations"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Attachments, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = Color.DarkBlue
            Attachments.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Attachments.Text = MyDataset.Tables(0).Rows.Count & " Attachment"
            Else
                Attachments.Text = MyDataset.Tables(0).Rows.Count & " Attachments"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Audits, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        ' Audit rows key the owning record in a column named ID rather than EAModuleID. This is
        ' the same filter BindData uses for the grid.
        MyValue = MyBiz.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Audit.ForeColor = Color.DarkBlue
            Audit.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Audit.Text = MyDataset.Tables(0).Rows.Count & " Audit"
            Else
                Audit.Text = MyDataset.Tables(0).Rows.Count & " Audits"
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        ' The -1 branch exits through ExitPage before BindData and the second set of counters. The
        ' counters then keep the untranslated English nouns written by the first pass.
        If ChangeID = -1 Then
            ' The message is written into the ErrorMessage label as a client-side VBScript MsgBox.
            ' Its text is looked up in Application under the language-prefixed key, and its title
            ' comes from the session value MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions Inc. sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLiaHelpDesk.com .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo ExitPage
        End If


        'Bind all the data controls to their respective recordset fields
        If ChangeID <> Nothing Then
            ' When ChangeID was never set from the session, this comparison is false and the grid
            ' is left unbound.
            BindData()
        End If

        'Update the number of Worklogs, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        ' The second pass repeats the queries but builds the nouns from Application. Because it
        ' overwrites the first pass, this text is what the user sees whenever the page gets this
        ' far. For example, 2 tasks in French give "2 " followed by the "French Tasks" entry.
        MyValue = MyBiz.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Color.DarkBlue
            Worklogs.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
            Else
                Worklogs.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Impacted Areas, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
            Else
                ImpactedAreas.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Tasks, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Task.ForeColor = Color.DarkBlue
            Task.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Task.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Task")
            Else
                Task.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Tasks")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Approvals, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Color.DarkBlue
            Approvals.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Approvals.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Approvals.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Finances, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Finances.ForeColor = Color.DarkBlue
            Finances.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Finances.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
            Else
                Finances.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing


        'Update the number of Associations, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        ' Associations are counted in both directions: rows owned by this change and rows that
        ' point at it as the associated record. This count can be larger than the owner-only count
        ' from the first pass, which it replaces.
        MyValue = MyBiz.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Associations.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
            Else
                Associations.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Attachments, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = Color.DarkBlue
            Attachments.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Attachments.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                Attachments.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Audits, has changed for this Change
        MyBiz = CreateObject("BizClass.NET")
        MyValue = MyBiz.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Audit.ForeColor = Color.DarkBlue
            Audit.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Audit.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
            Else
                Audit.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

        'Update the number of Field Request Attributes
        MyBiz = CreateObject("BizClass.NET")
        ' Request field attributes are counted only in this second pass. With zero rows the
        ' Attributes button keeps the text Translate gave it.
        MyValue = MyBiz.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        If MyDataset.Tables(0).Rows.Count > 0 Then
            Attributes.ForeColor = Color.DarkBlue
            Attributes.Font.Bold = True
            If MyDataset.Tables(0).Rows.Count = 1 Then
                Attributes.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
            Else
                Attributes.Text = MyDataset.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
            End If
        End If
        MyDataset.Dispose()
        MyBiz = Nothing

' Normal end of Page_Load, and also where the error path lands.
cmd_End:
        Exit Sub

' Errors are swallowed here. The page still renders with whatever controls were already filled.
cmd_Error:
        GoTo cmd_End


' Reached only from the -1 branch, which skips the grid and the translated counters.
ExitPage:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the base texts of the navigation buttons and labels. The counter blocks in Page_Load
    ''' later replace a button's text with a count whenever its query returns rows.
    ''' </summary>
    Private Sub Translate()

        Search.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Change")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Task.Text = Application.Item(Session("Language") & " Tasks")
        Approvals.Text = Application.Item(Session("Language") & " Approvals")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewChange.Text = Application.Item(Session("Language") & " New Change Request")
        CreateNewTask.Text = Application.Item(Session("Language") & " New Task Request")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ' CreateNewTask shows the "Create Task" text, because this later assignment replaces the
        ' one two lines above.
        CreateNewTask.Text = Application.Item(Session("Language") & " Create Task")
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")

    End Sub

    ''' <summary>
    ''' Abandon discards the whole session, including the change id and login details, before the
    ''' user is sent to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click


        Session.Abandon()
        Response.Redirect("Login.aspx")

ExitPage:
        Exit Sub
    End Sub


    ''' <summary>
    ''' The console page is whatever the session holds under ConsolePage, so different login types
    ''' can land on different consoles.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click


        Response.Redirect("ChangeProfile.aspx")

ExitPage:
        Exit Sub
    End Sub

    ''' <summary>
    ''' A DataGrid pages over its data source at bind time. The new index must therefore be set
    ''' before BindData fetches and rebinds the rows.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()

    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "AuditField_Click" Then
            Dim AuditField As String
            AuditField = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds and fills the audit grid for the change in the session. It is used on first load
    ''' and after every page change.
    ''' </summary>
    Public Sub BindData()
        ' Any error in the query or binding jumps to cmd_error and leaves the sub quietly, so the
        ' grid and labels keep their previous state.
        On Error GoTo cmd_Error


        Dim MyDataset As New DataSet
        Dim cmd_ColAuditDesc, cmd_ColAuditDate, cmd_ColBeforeValue, cmd_ColAfterValue As BoundColumn
        Dim cmd_viewButton As ButtonColumn
        Dim MyValue As Object
        Dim MyBiz As Object
        Dim SearchString As String
        Dim RowCount As Object
        Dim MaxRows As Object
        Dim LastRow As Integer
        Dim FirstRow As Integer

        ' Without a change id in the session there is nothing to filter on. The grid is left
        ' untouched.
        MyValue = Session("RecordLockChangeID")
        If MyValue Is Nothing Then GoTo ExitPage


        ' For change 42 the filter becomes "ID = 42 And EAModule = 'Change'", matching the Audit
        ' counter query in Page_Load.
        SearchString = "ID = " & MyValue & " And EAModule = '" & "Change" & "'"
        MaxRows = Session("MaxRows")

        Dim gbl_SortByField As Object
        Dim gbl_SortByOrder As Object

        gbl_SortByField = Session("gbl_SortByField")
        gbl_SortByOrder = Session("gbl_SortByOrder")

        MyBiz = CreateObject("BizClass.NET")
        ' All audit columns are fetched, newest first, with 9999 passed as the row argument.
        ' RowCount keeps the total number of rows returned, for the "of" part of the label.
        MyValue = MyBiz.EAGet("Audit", "*", SearchString, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyDataset = CType(MyValue, DataSet)
        RowCount = MyDataset.Tables(0).Rows.Count

        ' Bind the DataGrid1 to the Audit table in the dataset.
        DataGrid1.Columns.Clear()

        ' The first column shows the audited field name as a button. Clicking it raises the grid's
        ' item command with the command name AuditField_Click, which DataGrid1_Click checks.
        cmd_viewButton = New ButtonColumn
        cmd_viewButton.HeaderText = Application.Item(Session("Language") & " Field")
        cmd_viewButton.DataTextField = "AuditField"
        cmd_viewButton.CommandName = "AuditField_Click"
        cmd_viewButton.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(cmd_viewButton)

        ' Despite its variable name, this column shows AgentID under the Agent header.
        cmd_ColAuditDesc = New BoundColumn
        cmd_ColAuditDesc.HeaderText = Application.Item(Session("Language") & " Agent")
        cmd_ColAuditDesc.DataField = "AgentID"
        DataGrid1.Columns.Add(cmd_ColAuditDesc)

        cmd_ColBeforeValue = New BoundColumn
        cmd_ColBeforeValue.HeaderText = Application.Item(Session("Language") & " Before Value")
        cmd_ColBeforeValue.DataField = "BeforeValue"
        DataGrid1.Columns.Add(cmd_ColBeforeValue)

        cmd_ColAfterValue = New BoundColumn
        cmd_ColAfterValue.HeaderText = Application.Item(Session("Language") & " AfterValue")
        cmd_ColAfterValue.DataField = "AfterValue"
        DataGrid1.Columns.Add(cmd_ColAfterValue)

        cmd_ColAuditDate = New BoundColumn
        cmd_ColAuditDate.HeaderText = Application.Item(Session("Language") & " AuditDate")
        cmd_ColAuditDate.DataField = "AuditDate"
        DataGrid1.Columns.Add(cmd_ColAuditDate)

        ' After DataBind, Items holds the rows shown on the current page. Both the empty test and
        ' the row range below are based on it.
        DataGrid1.DataSource = MyDataset.Tables(0)
        DataGrid1.DataBind()

        ' With no rows on the page, both the pager label and the grid are hidden, and only the
        ' message label may show text.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A search criteria string starting with "1=2" clears the message instead of showing
            ' the no-records text.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Audit Records for Change Request")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so the first of three pages reads "Viewing Page 1 Of
            ' 3", with both words translated.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' This assumes 20 rows per page. Page index 1 gives (1 + 1) * 20 - 19 = 21, and with
            ' 20 items on the page LastRow is 21 + 20 - 1 = 40, so the label reads "Displaying
            ' 21-40 Of" the total.
            FirstRow = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            LastRow = FirstRow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRow & "-" & LastRow & " " & Application.Item(Session("Language") & " Of") & " " & RowCount
            NumFoundLabel.ForeColor = Color.White
        End If

        ' The grid has already copied what it renders during DataBind, so the dataset can be
        ' released here.
        MyDataset.Dispose()
        MyBiz = Nothing


cmd_end:
        Exit Sub

cmd_error:
        GoTo cmd_end


ExitPage:
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click


        Response.Redirect("ChangePassword.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        ' Each navigation handler below sends the browser to the sibling page for that part of the
        ' change. The change id travels in the session, not in the URL.
        Response.Redirect("ChangeFinance.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        Response.Redirect("ChangeAssociations.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        Response.Redirect("ChangeAttachments.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        ' Redirecting to this same page loads it fresh rather than as a postback. Translate
        ' therefore runs again, and the grid starts from its first page.
        Response.Redirect("ChangeAudit.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click

        Response.Redirect("ChangeSearch.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click

        ' Without setting StartNewChange, this opens the change page for the record already held
        ' in the session.
        Response.Redirect("Change.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click

        Response.Redirect("ChangeImpactedAreas.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click

        Response.Redirect("ChangeTasks.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click

        Response.Redirect("ChangeApprovals.aspx")

ExitPage:
        Exit Sub
    End Sub


    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click

        Response.Redirect("ChangeWorklog.aspx")

ExitPage:
        Exit Sub
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        Response.Redirect("ChangeConsole.aspx")

ExitPage:
        Exit Sub
    End Sub


    ''' <summary>
    ''' Sets StartNewChange to the string "True" before opening the change page, so that page can
    ''' tell a new request apart from editing the current one.
    ''' </summary>
    Private Sub CreateNewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewChange.Click

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

ExitPage:
        Exit Sub
    End Sub


    ''' <summary>
    ''' Same pattern as CreateNewChange: it sets StartNewTask to the string "True" and then opens
    ''' the task page.
    ''' </summary>
    Private Sub CreateNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewTask.Click

        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")

ExitPage:
        Exit Sub
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Unlike the other handlers, this one has no ExitPage label. The redirect alone ends the
        ' request.
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Declared Protected rather than Private, but like the others it is wired through Handles and
    ''' only redirects.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click


        Response.Redirect("ChangeAttributes.aspx")

ExitPage:
        Exit Sub
    End Sub

End Class
