' Shows the audit history of the incident held in Session("RecordLockIncidentID") in a grid, and
' marks the other incident pages' buttons with counts of related records. Page_Load sends contact
' logins away, applies the session locale and language, and binds the grid through BindData. It
' then runs one query per related table, and when a table has rows the matching button turns bold
' and dark blue with an "N item(s)" caption. BindData picks its query and column headings from
' Session("AuditType"), which a first request sets to Field and the three Show...Audit buttons
' replace; paging and those buttons bind again after Page_Load's own bind. All shown text comes
' from Application entries keyed by the session language followed by an English phrase, and the
' other handlers set session flags and redirect.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class Audit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Controls declared WithEvents are the server controls from the page markup; the Handles
    ''' clauses below attach the click handlers to them.
    ''' </summary>
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents AuditLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Worklog As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents AuditButton As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The grid's columns are not fixed here; BindData clears and rebuilds them on each bind to
    ''' match the audit type.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents ShowFieldAudit As System.Web.UI.WebControls.Button
    Protected WithEvents ShowNotificationAudit As System.Web.UI.WebControls.Button
    Protected WithEvents ShowEscalationAudit As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentAssociations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ErrorMessage is emptied on every load and only receives a client-side script block when the
    ''' incident ID is -1.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Contact logins never see this page; they are sent to their console page before anything
        ' is bound.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(CType(Session("ConsolePage"), String))
        End If

        ErrorMessage.Text = ""

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is ignored so the session keeps its default locale; any other
            ' value becomes the session's locale, which governs how dates and numbers are
            ' formatted in the grid.
            If Session("LCID") <> 0 Then
                Session.LCID = CType(Session("LCID"), Integer)
            End If
        End If

        ' A first request starts as a field audit, and postbacks keep the type last chosen.
        ' The Show...Audit handlers change the type afterwards and bind again, and their
        ' bind is the one that renders.
        If Not IsPostBack Then
            Session.Add("AuditType", "Field")
        End If

        ' Translate literals if necessary
        If Session("Language") <> "English" Then
            ' Translate runs before the count queries, so a bold "N items" caption set below
            ' replaces the translated plain caption for any table that has rows.
            Translate()
        End If


        ' Text lookups join the language name, a space and an English phrase, e.g. Language
        ' "French" reads Application("French Audit Information for Incident"); the incident ID is
        ' appended after a space, and the heading is built even when no ID is in session.
        Me.AuditLabel.Text = CType(Application(Session("Language") & " Audit Information for Incident") & " " & Session("RecordLockIncidentID"), String)

        Dim IncidentID As Object
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            IncidentID = Session("RecordLockIncidentID")
        End If

        If IncidentID Is Nothing Then
            'Nothing to do.
        ElseIf IncidentID = -1 Then
            ' Something went wrong on record locking.
            ErrorMessage.Text = CType("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>", String)
            ' Leaving here skips the grid bind and every count query, so only the message script
            ' and the heading are rendered.
            Exit Sub
        ElseIf Not IncidentID Is Nothing Then
            ' The grid is bound before the counts; on a Show...Audit or paging postback that
            ' handler binds it again later, and its bind is the one shown.
            BindData()

            Dim x As Object
            ' Each related-table query below creates its own late-bound object with CreateObject
            ' and drops the reference afterwards by setting x to Nothing.
            x = CreateObject("BizClass.NET")

            Dim IncidentWorklogDS As DataSet
            ' EAGet is given the table, the columns to return, a WHERE clause built from the
            ' incident ID, the number 999, a sort, and the caller's login type, login ID and
            ' session ID; only the row count of the first returned table is used here.
            IncidentWorklogDS = x.EAGet("IncidentWorkLog", _
                "IncidentID", _
                "IncidentID = " & Session("RecordLockIncidentID"), _
                999, _
                "WorkLogDate Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

            ' With no rows the button keeps the caption from Translate or the markup; with rows it
            ' turns bold dark blue and shows the count with a singular or plural phrase, e.g. 3
            ' rows gives "3 " plus Application(language & " Worklogs").
            If IncidentWorklogDS.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Color.DarkBlue
                Worklog.Font.Bold = True
                If IncidentWorklogDS.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = CType(IncidentWorklogDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Worklog")
                Else
                    Worklog.Text = CType(IncidentWorklogDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Worklogs")
                End If
            End If
            IncidentWorklogDS.Dispose()

            x = Nothing
            x = CreateObject("BizClass.NET")
            Dim AttachmentsDS As DataSet
            ' Attachments, approvals, attributes and impacted areas are matched on EAModule
            ' 'Incident' and EAModuleID equal to this incident, while worklogs are matched on
            ' IncidentID.
            AttachmentsDS = x.EAGet("Attachments", _
                "EAModuleID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)
            If AttachmentsDS.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If AttachmentsDS.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = CType(AttachmentsDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Attachment")
                Else
                    Attachments.Text = CType(AttachmentsDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            AttachmentsDS.Dispose()

            x = Nothing
            x = CreateObject("BizClass.NET")
            Dim ApprovalDS As DataSet
            ApprovalDS = x.EAGet("Approval", _
                "ApprovalID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)
            If ApprovalDS.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = Color.DarkBlue
                Approvals.Font.Bold = True
                If ApprovalDS.Tables(0).Rows.Count = 1 Then
                    Approvals.Text = CType(ApprovalDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Approval")
                Else
                    Approvals.Text = CType(ApprovalDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            ApprovalDS.Dispose()

            x = Nothing
            x = CreateObject("BizClass.NET")
            Dim AttributesDS As DataSet
            AttributesDS = x.EAGet("Attribute", _
                "AttributeID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)
            If AttributesDS.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If AttributesDS.Tables(0).Rows.Count = 1 Then
                    ' The Attributes button counts rows of the Attribute table but is captioned
                    ' with the Request Field phrases.
                    Attributes.Text = CType(AttributesDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Request Field")
                Else
                    Attributes.Text = CType(AttributesDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Request Fields")
                End If
            End If
            AttributesDS.Dispose()

            x = Nothing
            x = CreateObject("BizClass.NET")
            Dim ImpactedAreaDS As DataSet
            ImpactedAreaDS = x.EAGet("ImpactedArea", _
                "ImpactedAreaID", _
                "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), _
                999, _
                "EAModuleID Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)
            If ImpactedAreaDS.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If ImpactedAreaDS.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = CType(ImpactedAreaDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = CType(ImpactedAreaDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Impacted Areas")
                End If
            End If
            ImpactedAreaDS.Dispose()

            x = Nothing
            x = CreateObject("BizClass.NET")
            Dim AssociationDS As DataSet
            ' Associations are counted in both directions: rows where this incident is the source
            ' module and rows where it is the associated module, all adding to one count.
            AssociationDS = x.EAGet("Association", _
                "AssociationID", _
                "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", _
                999, _
                "AssociationID Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)
            If AssociationDS.Tables(0).Rows.Count > 0 Then
                IncidentAssociations.ForeColor = Color.DarkBlue
                IncidentAssociations.Font.Bold = True
                If AssociationDS.Tables(0).Rows.Count = 1 Then
                    IncidentAssociations.Text = CType(AssociationDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Association")
                Else
                    IncidentAssociations.Text = CType(AssociationDS.Tables(0).Rows.Count, String) & " " & Application(Session("Language") & " Associations")
                End If
            End If
            AssociationDS.Dispose()
            x = Nothing
        End If

ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            ' With Tracing "False", On Error Resume Next lets the session end and the redirect go
            ' ahead even if saving the agent status fails.
            On Error Resume Next
        End If

        ' Single quotes in the login ID are doubled, e.g. O'Neil becomes O''Neil, before it is
        ' passed as the first argument; the unescaped login ID is passed again as the caller
        ' identity.
        Dim LoginID As String = Replace(CType(Session("LoginID"), String), "'", "''")
        Dim bizObject As Object
        bizObject = CreateObject("BizClass.NET")
        Dim ReturnCode As Boolean
        ReturnCode = bizObject.SaveAgentStatus(LoginID, _
            "Logged Out", _
            Session("LoginType"), _
            Session("LoginID"), _
            Session.SessionID)
        bizObject = Nothing

        ' Abandon comes after the status save because the save still reads LoginType and LoginID
        ' from the session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect(CType("Incident.aspx?IncidentID=" & Session("RecordLockIncidentID"), String))
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The target is the console page stored in session for this login, the same one contact
        ' logins are sent to in Page_Load.
        Response.Redirect(CType(Session("ConsolePage"), String))
ErrorHandler:
    End Sub

    Private Sub Worklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' No incident ID is added to this URL or to the other incident-page redirects below.
        Response.Redirect("Worklog.aspx")
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("Attachments.aspx")
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("IncidentAssociations.aspx")
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Each tier key is removed first so that a value left from an earlier incident does not
        ' survive when this incident has none; the four tiers take the incident's product,
        ' version, platform and database in that order.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        Session.Remove("KBIncidentSearch")
        ' KBIncidentSearch is replaced with "True" on every visit through this link.
        Session.Add("KBIncidentSearch", "True")
        Response.Redirect("KnowledgebaseSearch.aspx")
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' This goes to Incident.aspx without the StartNewIncident flag that LinkButton3_Click
        ' sets.
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' BindData reads AuditType as last stored in Session. On a page-change postback that is the
    ''' audit type last chosen.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new index must be set before BindData, because DataBind uses CurrentPageIndex to
        ' choose the rows shown and BindData's page labels are computed from it.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AuditField_Click" Then
            Dim AuditField As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
        End If
    End Sub

    ''' <summary>
    ''' Returns without touching the grid when Session("RecordLockIncidentID") is missing. Each
    ''' audit query aliases its columns as C1 to C6, so the same bound-column names work for every
    ''' audit type while the headings change with the language lookups.
    ''' </summary>
    Public Sub BindData()
        Dim Audit As DataSet
        Dim FirstColumn As String
        Dim SecondColumn As String
        Dim FourthColumn As String
        Dim FifthColumn As String
        Dim SixthColumn As String
        Dim ActionHeader As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim MoreBindColumn As BoundColumn
        Dim ActionColumn As BoundColumn
        Dim OnlyOrMore As BoundColumn
        Dim MaxRows As Object
        Dim CheckSortString As Object

        Dim IncidentID As Object
        IncidentID = Session("RecordLockIncidentID")
        If IncidentID Is Nothing Then

            Exit Sub
        End If

        Dim bizObject As Object
        bizObject = CreateObject("BizClass.NET")

        Dim SortByField As Object
        Dim SortByOrder As Object
        Dim WhereString As String
        Dim ReturnString As String

        'Populate the column headings according to the type of audit.
        '***************************************************************
        ' These column names & values are used for standard audit field
        ' display.
        If Session("AuditType") = "Field" Then
            ReturnString = "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5, Action as C6 "
            FirstColumn = CType(Application(Session("Language") & " Audit Field"), String)
            SecondColumn = CType(Application(Session("Language") & " AgentID"), String)
            FourthColumn = CType(Application(Session("Language") & " Before Value"), String)
            FifthColumn = CType(Application(Session("Language") & " After Value"), String)
            SixthColumn = CType(Application(Session("Language") & " Audit Date"), String)
            ActionHeader = CType(Application(Session("Language") & " Action"), String)
            ' For IncidentID 42 the filter reads "ID = 42 And (EAModule = 'Incident' Or EAModule =
            ' 'IncidentWorklog')", so changes made through the incident's worklogs are listed
            ' together with changes to the incident itself.
            WhereString = CType("ID = " & IncidentID & " And (EAModule = 'Incident' Or EAModule = 'IncidentWorklog')", String)
            Dim AuditFieldDS As DataSet
            AuditFieldDS = bizObject.EAGet("Audit", _
                ReturnString, _
                WhereString, _
                999, _
                "AuditDate Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

            Audit = AuditFieldDS
        End If

        '*******************************************
        ' These column names & values will be used 
        ' for audit notification display.
        If Session("AuditType") = "Notification" Then
            ' Notification and escalation queries return only C1 to C5, and no C6 column is added
            ' for them below, so ActionHeader stays unset outside Field audits.
            ReturnString = "NotificationID as C1, NotificationDate as C2, Agent as C3, EMailAddress as C4, EMailSentDate as C5 "
            FirstColumn = CType(Application(Session("Language") & " NotificationID"), String)
            SecondColumn = CType(Application(Session("Language") & " Notification Date"), String)
            FourthColumn = CType(Application(Session("Language") & " Agent"), String)
            FifthColumn = CType(Application(Session("Language") & " E-Mail Address"), String)
            SixthColumn = CType(Application(Session("Language") & " E-Mail Sent Date"), String)
            WhereString = CType("EAModuleID = " & IncidentID & " And (EAModule = 'Incident' Or EAModule = 'IncidentWorklog')", String)


            Dim NotificationAuditDS As DataSet

            NotificationAuditDS = bizObject.EAGet("NotificationAudit", _
                ReturnString, _
                WhereString, _
                999, _
                "NotificationDate Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

            Audit = NotificationAuditDS
        End If

        '*******************************************
        ' These column names & values will be used 
        ' for audit escalation display.
        If Session("AuditType") = "Escalation" Then
            ReturnString = "EAModuleID as C1, EscalationID as C2, EscalationStartDate as C3, EscalationDate as C4, EAModule as C5 "
            ' The escalation grid's first column shows EAModuleID under the IncidentID heading.
            FirstColumn = CType(Application(Session("Language") & " IncidentID"), String)
            SecondColumn = CType(Application(Session("Language") & " EscalationID"), String)
            FourthColumn = CType(Application(Session("Language") & " Escalation Start Date"), String)
            FifthColumn = CType(Application(Session("Language") & " Escalation Date"), String)
            SixthColumn = CType(Application(Session("Language") & " EAModule"), String)
            WhereString = CType("EAModuleID = " & IncidentID & " And (EAModule = 'Incident' Or EAModule = 'IncidentWorklog')", String)

            Dim EscalationAuditDS As DataSet

            EscalationAuditDS = bizObject.EAGet("EscalationAudit", _
                ReturnString, _
                WhereString, _
                999, _
                "EscalationStartDate Desc", _
                Session("LoginType"), _
                Session("LoginID"), _
                Session.SessionID)

            Audit = EscalationAuditDS
        End If
        MaxRows = Session("MaxRows")

        SortByField = Session("gbl_SortByField")
        SortByOrder = Session("gbl_SortByOrder")

        ' The total row count is taken from the whole result, so the "Displaying x-y Of n" label
        ' shows the full size rather than one page.
        CheckSortString = Audit.Tables(0).Rows.Count

        ' Columns are cleared first; without this each extra bind in the same request, such as
        ' Page_Load followed by a Show...Audit click, would append another set.
        DataGrid1.Columns.Clear()

        MoreBindColumn = New BoundColumn
        MoreBindColumn.HeaderText = FirstColumn
        MoreBindColumn.DataField = "C1"
        DataGrid1.Columns.Add(MoreBindColumn)

        OnlyOrMore = New BoundColumn
        OnlyOrMore.HeaderText = SecondColumn
        OnlyOrMore.DataField = "C2"
        DataGrid1.Columns.Add(OnlyOrMore)

        ' Field audits put the Action column (C6) third, giving Audit Field, AgentID, Action,
        ' Before Value, After Value, Audit Date; the other types show C1 to C5 in order.
        If Session("AuditType") = "Field" Then
            ActionColumn = New BoundColumn
            ActionColumn.HeaderText = ActionHeader
            ActionColumn.DataField = "C6"
            DataGrid1.Columns.Add(ActionColumn)
        End If

        MoreBindColumn = New BoundColumn
        MoreBindColumn.HeaderText = FourthColumn
        MoreBindColumn.DataField = "C3"
        DataGrid1.Columns.Add(MoreBindColumn)

        MoreBindColumn = New BoundColumn
        MoreBindColumn.HeaderText = FifthColumn
        MoreBindColumn.DataField = "C4"
        DataGrid1.Columns.Add(MoreBindColumn)

        MoreBindColumn = New BoundColumn
        MoreBindColumn.HeaderText = SixthColumn
        MoreBindColumn.DataField = "C5"
        DataGrid1.Columns.Add(MoreBindColumn)

        DataGrid1.DataSource = Audit.Tables(0)
        DataGrid1.DataBind()

        ' With no items on the current page the grid and page label are hidden; the count label is
        ' blanked when Session("gbl_SearchCriteriaString") starts with "1=2" and shows the No
        ' Search Results text otherwise.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(CType(Session("gbl_SearchCriteriaString"), String), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = CType(Application(Session("Language") & " No Search Results"), String)
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' Page numbers shown are one-based, e.g. CurrentPageIndex 1 with 5 pages reads
            ' "Viewing Page 2 Of 5".
            PageLabel1.Text = CType(Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount, String)
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The record range assumes 20 items per page: page index 0 starts at 1, page index 2
            ' starts at 41, and with 7 items on that page LastRecord is 47.
            Dim FirstRecord As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim LastRecord As Integer = FirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = CType(Application(Session("Language") & " Displaying") & " " & FirstRecord & "-" & LastRecord & " " & Application(Session("Language") & " Of") & " " & CheckSortString, String)
            NumFoundLabel.ForeColor = Color.White
        End If

        Audit.Dispose()
        bizObject = Nothing
ErrorHandler:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The StartNewIncident flag is replaced with "True" before going to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The two search flags are set as a pair with opposite values, here Priority1Redirect
        ' "True" and OpenIncidentRedirect "False"; LinkButton2_Click sets the reverse.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        ' Unlike LinkButton1_Click, this also clears the stored search grid page before
        ' redirecting.
        Session.Remove("SearchDatagridPage")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Runs after Page_Load has already bound the grid. On this postback the grid is bound
    ''' twice, and the second bind is what renders.
    ''' </summary>
    Private Sub ShowFieldAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowFieldAudit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("AuditType")
        Session.Add("AuditType", "Field")
        ' The page index goes back to 0 because the previous type's page number may be beyond the
        ' page count of the new result set.
        DataGrid1.CurrentPageIndex = 0
        BindData()
ErrorHandler:
    End Sub

    Private Sub ShowNotificationAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowNotificationAudit.Click
        ' This handler and ShowEscalationAudit_Click set no error trap of their own; BindData
        ' still sets its own trap when Tracing is "False".
        Session.Remove("AuditType")
        Session.Add("AuditType", "Notification")
        DataGrid1.CurrentPageIndex = 0
        BindData()
    End Sub

    Private Sub ShowEscalationAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowEscalationAudit.Click
        Session.Remove("AuditType")
        Session.Add("AuditType", "Escalation")
        DataGrid1.CurrentPageIndex = 0
        BindData()
    End Sub

    Private Sub IncidentAssociations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("IncidentAssociations.aspx")
ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("IncidentConsole.aspx")
ErrorHandler:
    End Sub

    Private Sub Resolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("IncidentResolution.aspx")
ErrorHandler:
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("IncidentImpactedAreas.aspx")
ErrorHandler:
    End Sub

    Public Sub Translate()
        ' Called only when the language is not English; every caption comes from the same
        ' language-prefixed Application keys, and the plural defaults such as Worklogs and
        ' Attachments are later overwritten in Page_Load when the incident has related rows.
        SearchButton.Text = CType(Application(Session("Language") & " Search"), String)
        IncidentButton.Text = CType(Application(Session("Language") & " Incident"), String)
        ImpactedAreas.Text = CType(Application(Session("Language") & " Impacted Areas"), String)
        Worklog.Text = CType(Application(Session("Language") & " Worklogs"), String)
        Resolution.Text = CType(Application(Session("Language") & " Resolution"), String)
        Attachments.Text = CType(Application(Session("Language") & " Attachments"), String)
        IncidentAssociations.Text = CType(Application(Session("Language") & " Associations"), String)
        AuditButton.Text = CType(Application(Session("Language") & " Audit"), String)
        MainConsole.Text = CType(Application(Session("Language") & " Main Console"), String)
        IncidentConsole.Text = CType(Application(Session("Language") & " Incident Console"), String)
        HelpLink.Text = CType(Application(Session("Language") & " Help"), String)

        LinkButton2.Text = CType(Application(Session("Language") & " My Open Incidents"), String)
        LinkButton1.Text = CType(Application(Session("Language") & " Priority 1 Incidents"), String)

        ChangeSettings.Text = CType(Application(Session("Language") & " Change My Profile"), String)
        ChangePassword.Text = CType(Application(Session("Language") & " Change My Password"), String)
        Knowledgebase.Text = CType(Application(Session("Language") & " Search Knowledgebase"), String)
        Logout.Text = CType(Application(Session("Language") & " Logout"), String)

        LinkButton3.Text = CType(Application(Session("Language") & " Start New Incident"), String)

        ShowFieldAudit.Text = CType(Application(Session("Language") & " Show Field Audit"), String)
        ShowNotificationAudit.Text = CType(Application(Session("Language") & " Show Notification Audit"), String)
        ShowEscalationAudit.Text = CType(Application(Session("Language") & " Show Escalation Audit"), String)

        Approvals.Text = CType(Application(Session("Language") & " Approvals"), String)
        Attributes.Text = CType(Application(Session("Language") & " Request Fields"), String)

    End Sub

    ''' <summary>
    ''' Attributes, Approvals and Help redirect without the Tracing error trap used by the other
    ''' navigation handlers.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
