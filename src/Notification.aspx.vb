Imports System.Drawing

''' <summary>
''' Administrator page for maintaining notification rules. The grid lists every row of the
''' Notifications table. Clicking a row's ID stores the selection in session and redirects, so the
''' next fresh load fills the edit form. Save inserts or updates the rule, and Delete needs a Yes/No
''' confirmation. The session keys RecordLockNotificationID, HighlightedNotificationID and
''' NotificationsPageIndex carry the state across those redirects.
''' </summary>
Public Class Notification
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        ID = "Notification"
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the NotificationID of the record in the form. When it is empty, Save inserts a new row
    ''' and Delete refuses to start; when it is filled, Save updates that row and Yes deletes it.
    ''' </summary>
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox
    Protected WithEvents NotificationCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotifyWhomLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotifyWhom As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailSubjectLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmailSubject As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailBodyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmailBody As System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Item 0 is a blank placeholder. Loading a record overwrites item 0's text with the stored
    ''' module instead of selecting a matching item, and Clear and Yes set it back to a single
    ''' space.
    ''' </summary>
    Protected WithEvents Modules As System.Web.UI.WebControls.DropDownList
    Protected WithEvents EnabledLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Index 0 means enabled and is saved as 'TRUE'; index 1 means disabled and is saved as
    ''' 'FALSE'.
    ''' </summary>
    Protected WithEvents Enabled As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents NotificationsHelp As System.Web.UI.WebControls.Label
    Protected WithEvents ClearNotificationInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SaveNotification As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteNotification As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The columns are rebuilt in code by BindData on every bind. The item-range text in BindData
    ''' assumes 20 rows per page.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Auditing As System.Web.UI.WebControls.Button
    Protected WithEvents Escalations As System.Web.UI.WebControls.Button
    Protected WithEvents Notifications As System.Web.UI.WebControls.Button
    Protected WithEvents AgentAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents GroupAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents Categorizations As System.Web.UI.WebControls.Button
    Protected WithEvents Groups As System.Web.UI.WebControls.Button
    Protected WithEvents Agent As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Tokens that AddKeyword appends to the Notify Whom text; the blank first entry is appended
    ''' too if it is selected.
    ''' </summary>
    Protected WithEvents Keywords As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents AddKeyword As System.Web.UI.WebControls.Button
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents NotificationCriteria As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Editor that holds the e-mail body; Page_Load fills it from EMailBody and Save writes it
    ''' back.
    ''' </summary>
    Protected WithEvents FreeTextBox1 As FreeTextBoxControls.FreeTextBox

    ''' <summary>
    ''' The guards run in this order: contact logins, session timeout, administrator rights, then
    ''' login status. After that the two lists are filled once, a selected record is loaded on a
    ''' fresh request, the grid is bound on every request and the selected row is highlighted.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins are sent to their own console page before anything else runs.
        If Session.Item("LoginType") = "Contact" or Session.Item("LoginType") = "LDAP-Contact" Then
           Response.Redirect(Session.Item("ConsolePage"))
        End If

        ' A stored LCID replaces the session culture only when it is present and nonzero.
        If Not IsNothing(Session.Item("LCID")) Then
            If Session.Item("LCID") <> 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If

        ErrorMessage.Text = "" 
        Dim oRs As New ADODB.Recordset()
        Dim model

        If Session.Item("LoggedIn") Is Nothing Then 
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        ' The message is a client-side script written into the Literal. Exiting here means the
        ' grid is never bound for non-administrators.
        If Session.Item("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check if still logged in
        If StillLoggedIn() = False AND Session.Item("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' List items persist in view state across postbacks by default, so this normally fills the
        ' list only on the first request.
        If Modules.Items.Count < 1 Then
            ' This blank entry is the "nothing selected" value that Save rejects.
            Modules.Items.Add(" ")

            Modules.Items.Add("Approval")
            ' Licensed modules come from the business object, sorted ascending and capped at 100
            ' rows. They are inserted between "Approval" and the fixed entries below.
            model = CreateObject("EasyAccess.biz")
            oRs = model.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' On an empty result EOF is already true, so the loop below adds nothing.
            If not oRs.EOF Then
                oRs.MoveFirst()
            End If
            Do While oRs.EOF = False
                Modules.Items.Add(oRs.Fields("EAModule").Value)
                oRs.MoveNext
            Loop 
            oRs.Close
            model=Nothing

            ' Entries of the form "X, Y" pair one module with another. CheckCriteria adds join
            ' conditions for some of these pairs before validating the criteria.
            Modules.Items.Add("IncidentWorklog")
            Modules.Items.Add("ProblemWorklog")
            Modules.Items.Add("KnownErrorWorklog")
            Modules.Items.Add("ChangeWorkLog")
            Modules.Items.Add("TaskWorkLog")
            Modules.Items.Add("ProjectWorkLog")
            Modules.Items.Add("ProjectItem")
            Modules.Items.Add("WhiteBoard")
            Modules.Items.Add("IncidentWorklog, Incident")
            Modules.Items.Add("ChangeWorklog, Change")
            Modules.Items.Add("TaskWorklog, Task")
            Modules.Items.Add("Requisition")
            Modules.Items.Add("Approval, Change")
            Modules.Items.Add("Approval, Incident")
            Modules.Items.Add("Approval, Requisition")
            Modules.Items.Add("Approval, PurchaseOrder")
            Modules.Items.Add("Schedule")
            Modules.Items.Add("Asset, Schedule")
            Modules.Items.Add("Component, Schedule")
            Modules.Items.Add("Software, Schedule")
            Modules.Items.Add("Attribute")

        End if

        If Keywords.Items.Count < 1 Then
            Keywords.Items.Add(" ")
            Keywords.Items.Add("$AssignedTo$")
            Keywords.Items.Add("$AssignedToGroup$")
            Keywords.Items.Add("$Manager$")
            Keywords.Items.Add("$Submitter$")
            Keywords.Items.Add("$ContactEMail$")
            Keywords.Items.Add("$AssignedTo-MessageBoard$")
            Keywords.Items.Add("$AssignedToGroup-MessageBoard$")
            Keywords.Items.Add("$Manager-MessageBoard$")
            Keywords.Items.Add("$Submitter-MessageBoard$")
            Keywords.Items.Add("$Contact-MessageBoard$")
            Keywords.Items.Add("$Approver$")
            Keywords.Items.Add("$GroupManager$")
            Keywords.Items.Add("$GroupLead$")
            Keywords.Items.Add("$Implementor$")
            Keywords.Items.Add("$ImplementorGroup$")

        End If

        ' The default goes to the first option only on the first request, so a postback keeps the
        ' administrator's choice.
        If Not Page.IsPostBack Then
            Enabled.SelectedIndex = 0
        End If

        Dim RecordLockNotificationID
        ' DataGrid1_Click sets this key before redirecting. Its presence on a non-postback request
        ' means a record should be loaded into the form.
        RecordLockNotificationID = Session.Item("RecordLockNotificationID")

        'determine if record to lock
        If Not RecordLockNotificationID Is Nothing And Not Page.IsPostBack Then

            Dim WhereClause As String = "NotificationID = " & RecordLockNotificationID
            model = CreateObject("EasyAccess.biz")
            ' Up to 200 matching rows are fetched, but only the first row is read.
            oRs = model.EAGet("Notifications", "*", WhereClause, 200, "NotificationID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, True, True, True)

            If Not oRs.EOF Then
                ' Putting the ID in dbid makes the next Save an update of this record instead of
                ' an insert.
                dbid.Text = RecordLockNotificationID

                If Not IsDBNull(oRs.Fields("NotificationCriteria").Value) Then
                    NotificationCriteria.Text = oRs.Fields("NotificationCriteria").Value
                End If

                If Not IsDBNull(oRs.Fields("NotifyWho").Value) Then
                    NotifyWhom.Text = oRs.Fields("NotifyWho").Value
                End If

                If Not IsDBNull(oRs.Fields("Comments").Value) Then
                    Comment.Text = oRs.Fields("Comments").Value
                End If

                If Not IsDBNull(oRs.Fields("EMailSubject").Value) Then
                    EmailSubject.Text = oRs.Fields("EMailSubject").Value 
                End If

                If Not IsDBNull(oRs.Fields("EMailBody").Value) Then
                    FreeTextBox1.Text = oRs.Fields("EMailBody").Value 
                End If

                If Not IsDBNull(oRs.Fields("EAModule").Value) Then
                    ' Item 0 is selected by default, so renaming it shows the stored module as the
                    ' current choice. For example, a rule for "Schedule" makes item 0 read
                    ' "Schedule" while the later "Schedule" entry stays in the list.
                    Modules.Items(0).Text = oRs.Fields("EAModule").Value
                End If

                If Not IsDBNull(oRs.Fields("Enabled").Value) Then
                    ' Only the exact string "TRUE" selects enabled; any other non-null value
                    ' selects disabled.
                    If oRs.Fields("Enabled").Value = "TRUE" Then
                        Enabled.SelectedIndex = 0
                    Else
                        Enabled.SelectedIndex = 1
                    End If
                End If

            End If
            oRs.Close
            model=Nothing
        End If

        ' The saved page must be restored before BindData, because the binding and the page labels
        ' both use CurrentPageIndex.
        If Not IsNothing(Session.Item("NotificationsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("NotificationsPageIndex")
        End If
        BindData()

        ' This key holds the row's ItemIndex within the current page, not a NotificationID. It is
        ' applied after BindData because SelectedItem only exists once the items are bound.
        If Not IsNothing(Session.Item("HighlightedNotificationID")) Then
            DataGrid1.SelectedIndex = Session.Item("HighlightedNotificationID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            SaveNotification.Text = "Modify Notification"
        End If

    ErrorHandler:

    End Sub

    ''' <summary>
    ''' The highlight is dropped because a stored row index would point to a different record on the
    ''' new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("NotificationsPageIndex")
        Session.Add("NotificationsPageIndex",DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedNotificationID")
        BindData
    End Sub

    ''' <summary>
    ''' Reacts only to the ID button column's command. It stores the clicked row's key, row index
    ''' and current page. The redirect then makes a fresh GET, so Page_Load's non-postback branch
    ''' loads that record into the form.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "NotificationID_Click" Then
            Dim item As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedNotificationID")
            Session.Add("HighlightedNotificationID",e.Item.ItemIndex)
            Session.Remove("RecordLockNotificationID")
            Session.Add("RecordLockNotificationID",item)
            Session.Remove("NotificationsPageIndex")
            Session.Add("NotificationsPageIndex",DataGrid1.CurrentPageIndex)
            Response.Redirect("Notifications.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Fetches every notification (filter 1=1, up to 99999 rows, ordered by module). It copies the
    ''' ADO recordset into a DataSet through the OleDbDataAdapter overload that accepts a recordset
    ''' object, then rebuilds the columns and binds the grid.
    ''' </summary>
    Sub BindData()

        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session.Item("LoggedIn") is Nothing Then
           Response.Redirect("Login.aspx")
        End If
        Dim BoundNotificationCriteria As System.Web.UI.WebControls.BoundColumn
        Dim BoundNotificationID As System.Web.UI.WebControls.ButtonColumn
        Dim BoundEMailSubject As System.Web.UI.WebControls.BoundColumn
        Dim BoundNotifyWhom As System.Web.UI.WebControls.BoundColumn
        Dim BoundEnabled As System.Web.UI.WebControls.BoundColumn
        Dim BoundEAModule As System.Web.UI.WebControls.BoundColumn
        Dim oRs As New ADODB.Recordset()
        dim bizObject = CreateObject("EasyAccess.biz")
        oRs = bizObject.EAGet("Notifications", "*", "1=1", 99999, "EAModule Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, True, True, True)

        ' The total row count is taken from the recordset for the "of N Notifications Found" text.
        Dim RecordCount = oRs.RecordCount

        Dim dsDataSet As New System.Data.DataSet
        Dim objOleDbDataAdapter As New System.Data.OleDb.OleDbDataAdapter

        objOleDbDataAdapter.Fill(dsDataSet,oRs,"Results")

        ' Clearing first stops repeated binds from stacking duplicate copies of the columns added
        ' below.
        DataGrid1.Columns.Clear()

        'Add Bound Column
        BoundNotificationID = New System.Web.UI.WebControls.ButtonColumn()
        BoundNotificationID.HeaderText = "ID"
        BoundNotificationID.DataTextField = "NotificationID"
        ' This CommandName is the value DataGrid1_Click checks for.
        BoundNotificationID.CommandName = "NotificationID_Click"
        BoundNotificationID.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(BoundNotificationID)

        BoundEAModule = New System.Web.UI.WebControls.BoundColumn()
        BoundEAModule.HeaderText = "Module"
        BoundEAModule.DataField = "EAModule"
        DataGrid1.Columns.Add(BoundEAModule)

        BoundNotificationCriteria = New System.Web.UI.WebControls.BoundColumn()
        BoundNotificationCriteria.HeaderText = "Notification Criteria"
        BoundNotificationCriteria.DataField = "NotificationCriteria"
        DataGrid1.Columns.Add(BoundNotificationCriteria)

        BoundNotifyWhom = New System.Web.UI.WebControls.BoundColumn()
        BoundNotifyWhom.HeaderText = "Notify Whom"
        BoundNotifyWhom.DataField = "NotifyWho"
        DataGrid1.Columns.Add(BoundNotifyWhom)

        BoundEMailSubject = New System.Web.UI.WebControls.BoundColumn()
        BoundEMailSubject.HeaderText = "E-Mail Subject"
        BoundEMailSubject.DataField = "EMailSubject"
        DataGrid1.Columns.Add(BoundEMailSubject)

        BoundEnabled = New System.Web.UI.WebControls.BoundColumn()
        BoundEnabled.HeaderText = "Enabled"
        BoundEnabled.DataField = "Enabled"
        DataGrid1.Columns.Add(BoundEnabled)

        DataGrid1.DataSource=dsDataSet.Tables(0)
        DataGrid1.Databind()

        ' With no rows, the grid and the page label are hidden and the count text is blanked.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False

            NumFoundLabel.Text = ""
            numFoundLabel.ForeColor = Color.White

        Else

            ' CurrentPageIndex starts at zero, so 1 is added for display.
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1  & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White

            DataGrid1.Visible = True

            ' Assumes 20 rows per page. For page index 2 with 7 rows on it, ItemsFrom is (3*20)-19
            ' = 41 and ItemsTo is 41+7-1 = 47.
            Dim ItemsFrom = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim ItemsTo = ItemsFrom + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & ItemsFrom & "-" & ItemsTo & " of " & RecordCount & " Notifications Found"
            numFoundLabel.ForeColor = Color.White

        End If

        objOleDbDataAdapter.Dispose()
        bizObject=Nothing

ErrorHandler:
    End Sub

#region "NavigationBar"
    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub Escalations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Escalations.Click
        Response.Redirect("escalations.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
    End Sub


#end region

    ''' <summary>
    ''' Runs the checks in order and shows a message box script, then exits, at the first one that
    ''' fails. It then builds the column assignments and inserts the rule when dbid is empty,
    ''' otherwise updates it.
    ''' </summary>
    Private Sub SaveNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveNotification.Click
        ' The administrator check comes before error trapping is switched on, so it runs in every
        ' tracing mode.
        If Session.Item("IsAdmin") = False Then Exit Sub
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Trimming means text made only of spaces counts as empty.
        If Len(Trim(NotificationCriteria.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Notification Criteria. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Len(Trim(NotifyWhom.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Notify Whom.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Len(Trim(EmailSubject.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the E-Mail Subject "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Len(Trim(FreeTextBox1.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the E-Mail body.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A loaded record renamed item 0 to its module, so an unchanged selection passes this
        ' check.
        If Modules.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Module this Notification is for. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If NotificationCriteria.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Notification Criteria.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check NotificationCriteria
        if CheckCriteria(Modules.SelectedItem.Text, NotificationCriteria.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Notification Criteria is invalid. Please use SQL Where clause syntax.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' The $APPROVER$ token is matched without regard to case. It is allowed only with
        ' "Approval" or one of its four "Approval, X" variants.
        If Instr(UCase(NotifyWhom.Text), UCase("$APPROVER$")) > 0 Then
            If Modules.SelectedItem.Text <> "Approval" And Modules.SelectedItem.Text <> "Approval, Incident" And Modules.SelectedItem.Text <> "Approval, Change" And Modules.SelectedItem.Text <> "Approval, Requisition" And Modules.SelectedItem.Text <> "Approval, PurchaseOrder" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The $Approver$ keyword in the Notify Whom can only be used with a Notification for the Approval Module."", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Only slots 0 to 6 are filled. Each slot holds a "Column = 'value'" fragment with single
        ' quotes doubled, so O'Brien is written as 'O''Brien'.
        dim saveFields(255)

        saveFields(0) = "NotificationCriteria = '" & Replace(NotificationCriteria.Text, "'", "''") & "'"  'column 1 - item(0)

        If Not IsNothing(NotifyWhom.Text) And NotifyWhom.Text <> "" Then
            saveFields(1) = "NotifyWho = '" & Replace(NotifyWhom.Text, "'", "''") & "'" 'column 2 - item(1)
        Else
            saveFields(1) = "NotifyWho = ''"
        End If

        If Not IsNothing(EmailSubject) And EmailSubject.Text <> "" Then
            saveFields(2) = "EMailSubject = '" & Replace(EmailSubject.Text, "'", "''") & "'" 'column 3 - item(2)
        Else
            saveFields(2) = "EMailSubject = ''"
        End If

        ' The body is wrapped in html and body tags unless it already contains both "<html>" and
        ' "</html>" in lower case. For example, "Hello" is saved as
        ' "<html><body>Hello</body></html>".
        If Not IsNothing(FreeTextBox1) And FreeTextBox1.Text <> "" Then
            If InStr(FreeTextBox1.Text, "<html>") > 0 And InStr(FreeTextBox1.Text, "</html>") > 0 Then
                saveFields(3) = "EMailBody = '" & Replace(FreeTextBox1.Text, "'", "''") & "'" 'column 4 - item(3)
            Else
                saveFields(3) = "EMailBody = '<html><body>" & Replace(FreeTextBox1.Text, "'", "''") & "</body></html>'" 'column 4 - item(3)
            End If
        Else
            saveFields(3) = "EMailBody = ''"
        End If

        If Not IsNothing(Modules.SelectedItem) AndAlso Modules.SelectedItem.Text <> " " Then
            saveFields(4) = "EAModule = '" & Replace(Modules.SelectedItem.Text, "'", "''") & "'" 'column 5 - item(4)
        Else
            saveFields(4) = "EAModule = ''"
        End If

        If Enabled.SelectedIndex = 0 Then
            saveFields(5) = "Enabled = 'TRUE'" 'column 6 - item(5)
        Else
            saveFields(5) = "Enabled = 'FALSE'"  'column 6 - item(5)
        End If

        If Comment.Text <> "" Then
            saveFields(6) = "Comments = '" & Replace(Comment.Text, "'", "''") & "'"
        Else
            saveFields(6) = "Comments = ''"
        End If

        Dim result
        Dim bizObject 
        Dim ID
        bizObject = CreateObject("EasyAccess.biz")

        ' For an insert, the return value from EASave goes into dbid, so a second Save on the same
        ' form updates this record instead of inserting again.
        If dbid.Text = "" Then
            result = bizObject.EASave("Notifications", "NotificationID", saveFields, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, True, True, True, False)
            dbid.Text = result

        Else

            id = dbid.Text
            Dim LoginID As String = Session.Item("LoginID")
            ' The update is keyed on Val(id), so text that is not numeric becomes 0.
            result = bizObject.EAupdate(id, "Notifications", "NotificationID = " & Val(id), LoginID, saveFields, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, True, False, False, True, True, True, False)

        End If

        bizObject=Nothing

' Both normal completion and a trapped error arrive at this label. Err.Number tells them apart,
' and only success goes on to rebind and switch the buttons.
ErrorHandler:

        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Notification could not be saved.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' After a successful save the form is in edit mode: Delete is re-enabled and the
        ' confirmation buttons are off.
        BindData()
        SaveNotification.Text = "Modify Notification"
        DeleteNotification.Enabled = True
        DeleteNotification.Text = "Delete Notification"
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    ''' <summary>
    ''' Resets the form and the selection state, sets the stored page to 0 and redirects. Because no
    ''' record key is left, the next Page_Load starts with an empty form.
    ''' </summary>
    Private Sub ClearNotificationInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearNotificationInfo.Click
        dbid.Text = ""
        NotificationCriteria.Text = ""
        Modules.Items(0).Text = " "
        NotifyWhom.Text = ""
        FreeTextBox1.Text = ""
        EmailSubject.Text = ""
        Enabled.SelectedIndex = 0
        Comment.Text = ""
        SaveNotification.Text = "Save Notification"
        Session.Remove("HighlightedNotificationID")
        Session.Remove("RecordLockNotificationID")
        Session.Remove("NotificationsPageIndex")
        Session.Add("NotificationsPageIndex",0)
        DataGrid1.CurrentPageIndex = 0
        Response.Redirect("Notifications.aspx")
    End Sub

    ''' <summary>
    ''' First step of deleting. It needs a loaded record, then disables itself and enables Yes and
    ''' No. The row is only removed in Yes_Click.
    ''' </summary>
    Private Sub DeleteNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNotification.Click
        If Session.Item("IsAdmin") = False Then Exit Sub
        If dbid.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Notification to Delete. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            DeleteNotification.Text = "Are you sure?"
            DeleteNotification.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes the row keyed by Val(dbid.Text), where an empty dbid gives 0. It then does the same
    ''' reset and redirect as ClearNotificationInfo_Click.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session.Item("IsAdmin") = False Then Exit Sub
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim result
        Dim bizObject = CreateObject("EasyAccess.biz")
        Dim Where = "NotificationID = " & Val(dbid.Text)
        result = bizObject.EADelete("Notifications", Where, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, True, True, False) 
        bizObject=Nothing

        SaveNotification.Text = "Save Notification"
        DeleteNotification.Text = "Delete Notification"
        DeleteNotification.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        dbid.Text = ""
        NotificationCriteria.Text = ""
        Modules.Items(0).Text = " "
        NotifyWhom.Text = ""
        FreeTextBox1.Text = ""
        EmailSubject.Text = ""
        Enabled.SelectedIndex = 0
        Comment.Text = ""
        Session.Remove("HighlightedNotificationID")
        Session.Remove("RecordLockNotificationID")
        Session.Remove("NotificationsPageIndex")
        Session.Add("NotificationsPageIndex",0)
        DataGrid1.CurrentPageIndex = 0
        Response.Redirect("Notifications.aspx")

' A trapped error lands here before the reset, so the form and the session keys keep their values.
ErrorHandler: 
    End Sub

    ''' <summary>
    ''' For some paired modules, join conditions linking the Approval, Task or Attribute rows to the
    ''' paired table are appended before the business object validates the clause. For example,
    ''' "Approval, Change" with "Change.Status = 'Open'" becomes that text followed by "and (
    ''' Change.ChangeID &gt; 0 and Approval.EAModuleID = Change.ChangeID ...".
    ''' </summary>
    Public Function CheckCriteria(EAModule As String, Criteria As String) As Boolean
        if Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim NewCriteria As String
        If EAModule = "Approval, Change" Then
            NewCriteria = Criteria & " and ( Change.ChangeID > 0 and Approval.EAModuleID = Change.ChangeID and Approval.EAModule = 'Change')"
        elseif EAModule = "Approval, Incident" Then
            NewCriteria = Criteria & " and  Incident.IncidentID > 0 and Approval.EAModuleID = Incident.IncidentID and Approval.EAModule = 'Incident'"
        elseif EAModule = "Approval, PurchaseOrder" Then
            NewCriteria = Criteria & " and  PurchaseOrder.PurchaseOrderID > 0 and Approval.EAModuleID = PurchaseOrder.PurchaseOrderID and Approval.EAModule = 'PurchaseOrder'"
        elseif EAModule = "Approval, Requisition" Then
            NewCriteria = Criteria & " and  Requisition.RequisitionID > 0 and Approval.EAModuleID = Requisition.RequisitionID and Approval.EAModule = 'Requisition'"
        elseif EAModule = "Approval, Task" Then
            NewCriteria = Criteria & " and Task.TaskID > 0 and Approval.EAModuleID = Task.TaskID and Approval.EAModule = 'Task'"
        elseif EAModule = "Approval, BCMRequest" Then
            NewCriteria = Criteria & " and  BCMRequest.BCMRequestID > 0 and Approval.EAModuleID = BCMRequest.BCMRequestID and Approval.EAModule = 'BCMRequest'"
        elseif EAModule = "Task, BCMRequest" Then
            NewCriteria = Criteria & " and  BCMRequest.BCMRequestID > 0 and Task.EAModuleID = BCMRequest.BCMRequestID and Task.EAModule = 'BCMRequest'"
        elseif EAModule = "Attribute, Incident" Then
            NewCriteria = Criteria & " and  Attribute.EAModuleID = Incident.IncidentID" 
        else
            ' Modules without a pairing here are validated with the criteria exactly as entered.
            NewCriteria = Criteria
        end if

        Dim bizObject = CreateObject("EasyAccess.biz")
        ' If an error is trapped before this assignment, the function returns its default value,
        ' False.
        CheckCriteria = bizObject.CheckCriteria(EAModule, NewCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

ErrorHandler:

    End Function

    ''' <summary>
    ''' Cancels the confirmation and puts the Delete button back to its first-step state.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteNotification.Text = "Delete Notification"
        DeleteNotification.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The session is abandoned before the redirect, so every stored key, including the login
        ' and selection state, is discarded.
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Looks up LoginID in Agents first and falls back to LDAPLogin only when no agent row exists.
    ''' A status of "Logged Out" gives False in both tables. A null status gives False for an agent
    ''' row but True for an LDAP row. A trapped error returns the default, False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim LoginID As String
        ' Single quotes are doubled because the ID is placed inside a quoted SQL string literal.
        LoginID = Replace(session.Item("LoginID"),"'","''")
        Dim bizObject = CreateObject("EasyAccess.biz")
        dim oRs As ADODB.Recordset
        oRs = bizObject.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, False, False, True, True)

        If oRs.EOF Then
            StillLoggedIn = False
            ' The first recordset is closed and the object released before a new lookup against
            ' LDAPLogin replaces both.
            oRs.Close
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz")
            oRs = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID, False, False, False, False, True, True)

            If oRs.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(oRs.Fields("Status").Value) AndAlso oRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else
            oRs.MoveFirst
            If IsDBNull(oRs.Fields("Status").Value) Then
                StillLoggedIn = False
            Else 
                If oRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        oRs.Close
        bizObject = Nothing

ErrorHandler:

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        response.redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        response.redirect("ChangePassword.aspx")

ErrorHandler:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        ' Remove followed by Add replaces any earlier value of this flag before the redirect.
        Session.Add("OpenIncidentRedirect","True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect","True")
        Response.Redirect("Search.aspx")
    End Sub 

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident","True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        response.redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click
        response.redirect("Agents.aspx")
    End Sub

    ''' <summary>
    ''' Keywords are joined with semicolons. Adding "$Manager$" and then "$Submitter$" to an empty
    ''' box gives "$Manager$;$Submitter$".
    ''' </summary>
    Private Sub AddKeyword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddKeyword.Click
        If Trim(NotifyWhom.Text) = "" Then
            NotifyWhom.Text = Keywords.SelectedItem.Text
        Else
            NotifyWhom.Text = NotifyWhom.Text & ";" & Keywords.SelectedItem.Text
        End If
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        response.redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        response.redirect("HelpConsole.aspx")
    End Sub

End Class
