' Shows the audit trail for the known error whose ID is held in session as a paged grid, and links
' to the other known error pages and consoles. Page_Load sets the culture and labels, then calls
' BindData. BindData picks one of three audit queries from the session's AuditType, fetches rows
' through a late-bound COM object, copies the ADO recordset into a DataSet and rebuilds the grid's
' five columns. The three Show...Audit handlers change AuditType and rebind, and paging rebinds
' with the new index, so session keys carry all state between postbacks. Most other handlers only
' set session flags and redirect.
Option Explicit On 

Imports System.EventArgs
Imports System.Object
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.ComponentModel.ListBindableAttribute
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Web.Configuration
Imports System.Data
Imports ADODB
Imports System.DateTime

''' <summary>
''' Handlers read their context from Session and Application values; the page keeps no fields of its
''' own beyond the designer placeholder.
''' </summary>
Public Class KnownErrorAudit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Load and only calls the designer's empty initializer, so all page setup happens
    ''' in Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Redirects contact logins, applies the session culture, fixes the audit type on first view,
    ''' writes the translated labels and binds the grid when a known error ID is in session. On
    ''' postbacks it binds before any click handler runs, so handlers that change the audit type or
    ''' page must bind a second time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim intResult As Object
        Dim RecordLockKnownErrorID As Object

        ' Error trapping is switched on only when Tracing is the string "False"; with any other
        ' value errors propagate and show normally, while trapped errors jump to PageError and the
        ' request ends without a message.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        ' Contact logins cannot view audits; they are sent to the console page named in session
        ' before anything else is set up.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        'Translate dates to session specific cultural info
        If IsNothing(Session("LCID")) = False Then
            ' A stored LCID of zero means no culture override; any other value changes the
            ' session's culture, which governs how the grid's dates are formatted.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' A first request starts as a field audit, and postbacks keep the type last chosen.
        ' Session.Add overwrites an existing key.
        If Not IsPostBack Then
            Session.Add("AuditType", "Field")
        End If
        ' Application holds translations keyed by language name, a space and the English text, for
        ' example "English Audit Information for Known Error"; the raw session ID is appended
        ' after the looked-up heading.
        Me.AuditLabel.Text = Application.Item(Session("Language") & " Audit Information for Known Error") & " " & Session("RecordLockKnownErrorID")

        If IsNothing(Session("RecordLockKnownErrorID")) = False Then
            RecordLockKnownErrorID = Session("RecordLockKnownErrorID")
        End If

        ' Only non-English sessions overwrite control texts; for English the texts already on the
        ' controls are kept.
        If Session("Language") <> "English" Then
            Translate()
        End If


        ' Binding is skipped when no known error ID was in session; BindData repeats that check
        ' and also requires the ID to be numeric.
        Select Case RecordLockKnownErrorID
	 
			    Case Nothing
				    Exit Select
			    Case Else
				    BindData()
				
				    Exit Select
				
        End Select
			
' Reached both by falling through after binding and by a trapped error; in both cases the load
' ends here.
PageError: 
        Exit Sub
	
    End Sub


    ''' <summary>
    ''' Records the agent as logged out through the COM business object, then ends the session and
    ''' returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        Dim lngResult As Object
        Dim ctrLogin As Object
        Dim LoginID As String

        If Session("Tracing") = "False" Then
            ' Resume Next lets the logout reach Session.Abandon and the redirect even if creating
            ' the object or saving the status fails.
            On Error Resume Next
        End If

        ' Single quotes are doubled for the first argument, while the fourth argument below passes
        ' the login ID unchanged.
        LoginID = Replace(Session("LoginID"), "'", "''")

        ctrLogin = CreateObject("EasyAccess.biz")

        'Save status
        lngResult = ctrLogin.SaveAgentStatus(LoginID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ctrLogin = Nothing

        'Redirect

        Session.Abandon()
        ' The session is abandoned before redirecting, so the login page is reached without this
        ' session's values.
        Response.Redirect("Login.aspx")
PageError:
        Exit Sub
    End Sub


    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("KnownError.aspx")

        Exit Sub
    End Sub

    ''' <summary>
    ''' Each lookup key is the session language, a space and the English caption, so for a language
    ''' of French the search button takes the item "French Search".
    ''' </summary>
    Private Sub Translate()
        '*************************************************************************************************
        'Procedure:		Translate()
        'Purpose:		Translate text into specified language
		'*************************************************************************************************
        'Change Language of all labels and button text
        Me.SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.KnownErrorButton.Text = Application.Item(Session("Language") & " Known Error")
        Me.Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Me.Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Me.Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.AuditButton.Text = Application.Item(Session("Language") & " Audit")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Known Errors")
        Me.LinkButton3.Text = Application.Item(Session("Language") & " New Known Error")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.ShowFieldAudit.Text = Application.Item(Session("Language") & " Show Field Audit")
        Me.ShowNotificationAudit.Text = Application.Item(Session("Language") & " Show Notification Audit")
        Me.ShowEscalationAudit.Text = Application.Item(Session("Language") & " Show Escalation Audit")
    End Sub

    ''' <summary>
    ''' Like the other navigation handlers, it traps errors only when Tracing is "False" and
    ''' otherwise just redirects; the PageError label needs no Exit Sub because it is the last
    ''' statement.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        '*************************************************************************************************
        'Procedure:		MainConsole_Click()
        'Purpose:		Show the main console
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect(Session("ConsolePage"))

PageError:
    End Sub


    ''' <summary>
    ''' Opens the known error worklog page without changing any session values first.
    ''' </summary>
    Private Sub Worklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklog.Click
        '*************************************************************************************************
        'Procedure:		Worklog_Click()
        'Purpose:		Show associated worklogs
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownErrorWorklog.aspx")

PageError:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        '*************************************************************************************************
        'Procedure:		Attachments_Click()
        'Purpose:		Show associated attachments
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownErrorAttachments.aspx")

PageError:
    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        '*************************************************************************************************
        'Procedure:		Associations_Click()
        'Purpose:		Show associated features
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownErrorAssociations.aspx")

PageError:
    End Sub

    ''' <summary>
    ''' Seeds the knowledgebase search with this known error's product, version, platform and
    ''' database as tiers one to four, then flags the search as coming from a known error.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        ' Each tier is removed before it is set, so a tier absent from this known error does not
        ' keep a value left by an earlier search.
        Session.Remove("KBSearchTier1")
        If IsNothing(Session("KnownErrorProduct")) = False Then
            Session.Add("KBSearchTier1", Session("KnownErrorProduct"))
        End If

        Session.Remove("KBSearchTier2")
        If IsNothing(Session("KnownErrorVersion")) = False Then
            Session.Add("KBSearchTier2", Session("KnownErrorVersion"))
        End If

        Session.Remove("KBSearchTier3")
        If IsNothing(Session("KnownErrorPlatform")) = False Then
            Session.Add("KBSearchTier3", Session("KnownErrorPlatform"))
        End If

        Session.Remove("KBSearchTier4")
        If IsNothing(Session("KnownErrorDatabase")) = False Then
            Session.Add("KBSearchTier4", Session("KnownErrorDatabase"))
        End If

        ' The flag is set to the string "True" whatever was stored before.
        Session.Remove("KBKnownErrorSearch")
        Session.Add("KBKnownErrorSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        '*************************************************************************************************
        'Procedure:		SearchButton_Click()
        'Purpose:		Show search console
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        Response.Redirect("KnownErrorSearch.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Clears the _backtoLogin key so the profile page is entered without it set.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        '*************************************************************************************************
        'Procedure:		ChangeSettings_Click()
        'Purpose:		Change Settings
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        Session.Remove("_backtoLogin")
        'Redirect
        Response.Redirect("ChangeProfile.aspx")

PageError:
    End Sub


    ''' <summary>
    ''' The grid's columns and data are rebuilt on each bind, so after changing the page index it
    ''' must bind again; Page_Load has already bound the old page earlier in this postback.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        '*************************************************************************************************
        'Procedure:		DataGrid1_Paged()
        'Purpose:		Set page index 
        '*************************************************************************************************


        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub


    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        
        Dim strSQL As String
        Dim rsSQL As ADODB.Recordset
		
        Select Case e.CommandName
			
            Case "AuditField_Click"
                strSQL = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
				
        End Select
 
    End Sub


    ''' <summary>
    ''' Fetches the audit rows for the session's known error and rebuilds DataGrid1 from them, along
    ''' with the page and count labels. Only the query and the header texts vary with AuditType;
    ''' each query aliases its five columns as C1 to C5, so the same five grid columns bind
    ''' whichever type is shown.
    ''' </summary>
    Sub BindData()

        '*************************************************************************************************
        'Procedure:		BindData()
        'Purpose: 0     BindData() - Populates a dataset with records and binds it to the datagrid server control on the aspx page
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        Dim strSearchColumns As String
        Dim rsSearchResults As Recordset = New ADODB.Recordset

        Dim varInternalID As Object

        Dim bfldAuditField As BoundColumn
        Dim bfldAuditField1 As BoundColumn
        Dim bfldAuditField2 As BoundColumn
        Dim bfldAuditField3 As BoundColumn
        Dim bfldAuditField4 As BoundColumn
        Dim bfldPageView2 As ButtonColumn
        Dim strResultID As String
        Dim strResultID1 As String
        Dim strResultID2 As String
        Dim strResultID3 As String
        Dim strResultID4 As String
        Dim varRecordLockID As Object
		
        varRecordLockID = Session("RecordLockKnownErrorID")
		
        ' The ID is joined into the filter text below, so binding stops unless it is present and
        ' numeric.
        If IsNothing(varRecordLockID) Then Exit Sub
        If Not IsNumeric(varRecordLockID) Then Exit Sub
		
        Dim ctrParse, rsParse, lngResult As Object
        Dim varMaxRows, varSortByField, varSortByOrder, varItemCount As Object
        Dim recSearchResults As Recordset
        Dim sqlAdapSearchResults As OleDbDataAdapter
        Dim dsSearchResults As DataSet
        Dim intPageNumber As Integer
        Dim intStartDisp As Integer
        Dim intEndDisp As Integer

        ' Late-bound COM object whose EAGet call returns an ADO recordset; the reference is
        ' dropped at the end of a bind that completes.
        ctrParse = CreateObject("EasyAccess.biz")

        ' Only the values "Field", "Notification" and "Escalation" select a query; the field audit
        ' reads the Audit table by ID and uses untranslated column names as headers.
        If Session("AuditType") = "Field" Then
            strSearchColumns = "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5 "
            strResultID = "AuditField"
            strResultID1 = "AgentID"
            strResultID2 = "BeforeValue"
            strResultID3 = "AfterValue"
            strResultID4 = "AuditDate"
            varInternalID = varRecordLockID
            strSearchColumns = "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5 "
            ' Rows are taken from both the KnownError and KnownErrorWorklog modules, newest audit
            ' date first.
            rsSearchResults = ctrParse.EAGet("Audit", strSearchColumns, "ID = " & varRecordLockID & " And (EAModule = 'KnownError' Or EAModule = 'KnownErrorWorklog')", 999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' Notification audits match on EAModuleID instead of ID and take their headers from the
        ' Application translations.
        If Session("AuditType") = "Notification" Then
            strSearchColumns = "NotificationID as C1, NotificationDate as C2, Agent as C3, EMailAddress as C4, EMailSentDate as C5 "
            strResultID = Application.Item(Session("Language") & " NotificationID")
            strResultID1 = Application.Item(Session("Language") & " Notification Date")
            strResultID2 = Application.Item(Session("Language") & " Agent")
            strResultID3 = Application.Item(Session("Language") & " EMailAddress")
            strResultID4 = Application.Item(Session("Language") & " EMailSentDate")
            varInternalID = varRecordLockID
            rsSearchResults = ctrParse.EAGet("NotificationAudit", strSearchColumns, "EAModuleID = " & varRecordLockID & " And (EAModule = 'KnownError' Or EAModule = 'KnownErrorWorklog')", 999, "NotificationDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Session("AuditType") = "Escalation" Then
            ' Escalation audits show the module ID in the first column, so its header uses the
            ' KnownErrorID translation, and they sort by escalation start date, newest first.
            strSearchColumns = "EAModuleID as C1, EscalationID as C2, EscalationStartDate as C3, EscalationDate as C4, EAModule as C5 "
            strResultID = Application.Item(Session("Language") & " KnownErrorID")
            strResultID1 = Application.Item(Session("Language") & " EscalationID")
            strResultID2 = Application.Item(Session("Language") & " EscalationStartDate")
            strResultID3 = Application.Item(Session("Language") & " EscalationDate")
            strResultID4 = Application.Item(Session("Language") & " EAModule")
            varInternalID = varRecordLockID
            rsSearchResults = ctrParse.EAGet("EscalationAudit", strSearchColumns, "EAModuleID = " & varRecordLockID & " And (EAModule = 'KnownError' Or EAModule = 'KnownErrorWorklog')", 999, "EscalationStartDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        varMaxRows = Session("MaxRows")
        varSortByField = Session("gbl_SortByField")
        varSortByOrder = Session("gbl_SortByOrder")
        ' The recordset's count is read before Fill and later shown as the total in the display
        ' label.
        varItemCount = rsSearchResults.RecordCount

        sqlAdapSearchResults = New OleDbDataAdapter
        dsSearchResults = New DataSet
        ' Fill copies the ADO recordset into a DataTable named Results, which is the dataset's
        ' first table and the one bound below.
        sqlAdapSearchResults.Fill(dsSearchResults, rsSearchResults, "Results")

        ' Columns are added on every bind, so clearing them first keeps the grid from gaining a
        ' duplicate set on each rebind.
        DataGrid1.Columns.Clear()

        'Add a hyperlink column to the datagrid
        bfldPageView2 = New ButtonColumn
        ' The first column is a button column showing C1, whose command name is the one
        ' DataGrid1_Click tests for.
        bfldPageView2.HeaderText = strResultID
        bfldPageView2.DataTextField = "C1"
        bfldPageView2.CommandName = "AuditField_Click"
        bfldPageView2.ItemStyle.ForeColor = Blue

        'Add a field column to the datagrid
        bfldAuditField = New BoundColumn
        ' The bound columns C2 to C5 take their headers from the strings chosen above for the
        ' current audit type.
        bfldAuditField.HeaderText = strResultID1
        bfldAuditField.DataField = "C2"

        'Add a field column to the datagrid
        bfldAuditField1 = New BoundColumn
        bfldAuditField1.HeaderText = strResultID2
        bfldAuditField1.DataField = "C3"

        'Add a field column to the datagrid
        bfldAuditField2 = New BoundColumn
        bfldAuditField2.HeaderText = strResultID3
        bfldAuditField2.DataField = "C4"

        'Add a field column to the datagrid
        bfldAuditField3 = New BoundColumn
        bfldAuditField3.HeaderText = strResultID4
        bfldAuditField3.DataField = "C5"

        'Explicitly add columns to datagrid
        DataGrid1.Columns.Add(bfldPageView2)
        DataGrid1.Columns.Add(bfldAuditField)
        DataGrid1.Columns.Add(bfldAuditField1)
        DataGrid1.Columns.Add(bfldAuditField2)
        DataGrid1.Columns.Add(bfldAuditField3)

        DataGrid1.DataSource = dsSearchResults.Tables(0)
        DataGrid1.DataBind()

        ' Items holds only the rows of the current page, so zero here means nothing was bound for
        ' this page.
        If DataGrid1.Items.Count = 0 Then
            'Hide paging controls if there are no search results
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            'This is a quick check to determine whether a search SQL string was built. If the string starts with '1=2' then there is no sql and this is the initial page load and no
            ' message should be shown. If the string starts with '1=1 then this datagrid is being populated by a Modify or Status function and no records meet the conditions.

            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                ' Cleared in the initial-load case so no count from an earlier bind remains on the
                ' label.
                Me.NumFoundLabel.Text = ""
            Else
                Me.NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                Me.NumFoundLabel.ForeColor = White
            End If
        Else
            'Display paging controls as there are search results to show
            Me.PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White

            DataGrid1.Visible = True


            'Calculate indexes in reference to total records found
            intPageNumber = DataGrid1.CurrentPageIndex + 1
            ' Uses twenty rows per page: page 3 starts at ((3 * 20) - 20) + 1 = 41, and with 7
            ' rows on that page the end is 41 + 7 - 1 = 47, giving "Displaying 41-47 Of 47" when
            ' the recordset held 47 rows.
            intStartDisp = ((intPageNumber * 20) - 20) + 1
            intEndDisp = intStartDisp + DataGrid1.Items.Count - 1

            Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & intStartDisp & "-" & intEndDisp & " " & Application.Item(Session("Language") & " Of") & " " & varItemCount

            Me.NumFoundLabel.ForeColor = White
        End If

        ' Disposes the adapter and drops the COM reference; a trapped error earlier skips both and
        ' goes straight to PageError.
        sqlAdapSearchResults.Dispose()
        ctrParse = Nothing
 
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Flags that a new known error should be started, then opens the known error page.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    ''' <summary>
    ''' Sets the OpenKnownErrorRedirect flag and removes the saved KnownErrorSearchDatagridPage
    ''' value, then opens the known error search page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Dim lngResult As Object
        Dim ctrLogin As Object
        Dim dteCurrentDate As Object
        Dim LoginID As String
		
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")

        Session.Remove("KnownErrorSearchDatagridPage")

        Response.Redirect("KnownErrorSearch.aspx")
		
PageError: 
	    Exit Sub
	
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangePassword.Click
        '*************************************************************************************************
        'Procedure:		ChangePassword_Click()
        'Purpose:		Change Password
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If


        'Redirect
        Response.Redirect("ChangePassword.aspx")

PageError:
    End Sub

    Private Sub ShowFieldAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowFieldAudit.Click
        ' The type is kept in session so that later postbacks, paging included, rebuild the grid
        ' for the same audit.
        Session.Remove("AuditType")
        Session.Add("AuditType", "Field")
        ' Page_Load has already bound the grid on this postback. This second bind replaces
        ' the grid with the chosen audit type.
        DataGrid1.CurrentPageIndex = 0
        BindData()
    End Sub

    Private Sub ShowNotificationAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowNotificationAudit.Click
        ' Stored in session as in the field audit handler; the string must match the test in
        ' BindData exactly.
        Session.Remove("AuditType")
        Session.Add("AuditType", "Notification")
        ' Rebinds after Page_Load's bind, as in the field audit handler.
        DataGrid1.CurrentPageIndex = 0
        BindData()
    End Sub

    Private Sub ShowEscalationAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowEscalationAudit.Click
        ' Stored in session as in the field audit handler; the string must match the test in
        ' BindData exactly.
        Session.Remove("AuditType")
        Session.Add("AuditType", "Escalation")
        ' Rebinds after Page_Load's bind, as in the field audit handler.
        DataGrid1.CurrentPageIndex = 0
        BindData()
    End Sub

    ''' <summary>
    ''' Opens the incident console with the same trapping as the other navigation handlers.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        '*************************************************************************************************
        'Procedure:		IncidentConsole_Click()
        'Purpose:		Show the incident console
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("IncidentConsole.aspx")

PageError:
    End Sub

    ''' <summary>
    ''' Returns to the known error page without setting StartNewKnownError, unlike
    ''' LinkButton3_Click.
    ''' </summary>
    Private Sub KnownErrorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownErrorButton.Click
        '*************************************************************************************************
        'Procedure:		KnownErrorButton_Click()
        'Purpose:		Show the known error
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownError.aspx")

PageError:
    End Sub

    ''' <summary>
    ''' Opens the resolution page without changing any session values first.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        '*************************************************************************************************
        'Procedure:		Resolution_Click()
        'Purpose:		Show the resolution
        '*************************************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownErrorResolution.aspx")

PageError:
    End Sub

    ''' <summary>
    ''' Redirects to this same page as a fresh request, so IsPostBack is false and Page_Load resets
    ''' the audit type to Field with the grid on its first page.
    ''' </summary>
    Private Sub AuditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AuditButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        'Redirect
        Response.Redirect("KnownErrorAudit.aspx")

PageError:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, no error trapping is set up here.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
