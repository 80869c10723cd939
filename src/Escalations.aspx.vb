' Backs an administrator page for creating, editing and deleting escalation rules, each stored as
' a row of the Escalations table through a late-bound biz COM object created for each call.
' Page_Load checks the session, fills the module, keyword and unit lists, loads the record whose
' ID DataGrid1_Click placed in the session, and then lets BindData redraw the grid of all rules.
' The selection moves between requests only through the session keys RecordLockEscalationID,
' HighlightedEscalationID and EscalationsPageIndex, and each grid click ends in a redirect so that
' the record loads on a fresh, non-postback request. SaveEscalation_Click validates the form, has
' CheckCriteria test both criteria, and builds "Column = value" strings that are inserted when
' dbid is empty and updated otherwise. Deleting takes two steps: DeleteEscalation_Click shows Yes
' and No, and Yes_Click removes the row and clears the form.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports ADODB

''' <summary>
''' Code-behind for the escalations page. In each method that checks the Tracing session value, that
''' value decides whether errors jump to an empty ErrHandler label and are swallowed, or surface to
''' the caller.
''' </summary>
Public Class escalations
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds the ID of the escalation loaded in the form. Empty means the form describes a new
    ''' rule: SaveEscalation_Click then inserts rather than updates, and DeleteEscalation_Click
    ''' refuses to start a delete.
    ''' </summary>
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox
    Protected WithEvents EscalationStartCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EscalationStartCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents EscalationStopCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EscalationStopCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents EscalateAfterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EscalateAfter As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Unit list whose first item is a blank placeholder. SaveEscalation_Click rejects a save while
    ''' the selected text is a single space.
    ''' </summary>
    Protected WithEvents EscalateAfterType As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Module list with the same blank-first convention. Its selected text is stored in EAModule
    ''' and passed to CheckCriteria, which adds join conditions for some composite names.
    ''' </summary>
    Protected WithEvents Modules As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ActionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents TypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    Protected WithEvents EnabledLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Index 0 stands for enabled and index 1 for disabled, both when a record is loaded from the
    ''' Enabled column and when it is saved.
    ''' </summary>
    Protected WithEvents Enabled As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents EscalationIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EscalationID As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SetFieldInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotifyWhomLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotifyWhom As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailSubjectLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmailSubject As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailBodyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmailBody As System.Web.UI.WebControls.TextBox
    Protected WithEvents SetFieldLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SetField As System.Web.UI.WebControls.TextBox
    Protected WithEvents SetFieldIfLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SetFieldIf As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearEscalationInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SaveEscalation As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteEscalation As System.Web.UI.WebControls.Button

#End Region
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Grid of all escalations. BindData rebuilds its columns on every bind, and its ID column
    ''' raises the command that DataGrid1_Click handles.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Yes and No form the confirmation pair. DeleteEscalation_Click makes them visible, and
    ''' Yes_Click and No_Click hide them again.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents SendEMailAction As System.Web.UI.WebControls.CheckBox
    Protected WithEvents SetFieldAction As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Continuous and OneTime are kept opposite by their CheckedChanged handlers, and each is saved
    ''' as 'TRUE' or 'FALSE' text.
    ''' </summary>
    Protected WithEvents Continuous As System.Web.UI.WebControls.CheckBox
    Protected WithEvents OneTime As System.Web.UI.WebControls.CheckBox
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Auditing As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Notifications As System.Web.UI.WebControls.Button
    Protected WithEvents AgentAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents GroupAssignments As System.Web.UI.WebControls.Button
    Protected WithEvents Categorizations As System.Web.UI.WebControls.Button
    Protected WithEvents Groups As System.Web.UI.WebControls.Button
    Protected WithEvents Agent As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Offers placeholder tokens such as $Manager$ for the Notify Whom box; AddKeyword_Click copies
    ''' the chosen one in.
    ''' </summary>
    Protected WithEvents Keywords As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AddKeyword As System.Web.UI.WebControls.Button
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Rich-text editor through which the e-mail body is shown (from EMailBody) and read back on
    ''' save.
    ''' </summary>
    Protected WithEvents FreeTextBox2 As FreeTextBoxControls.FreeTextBox

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are trapped only when Tracing is exactly "False". Any other value, including a
        ' missing one, lets them surface.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        ' This local hides the EscalationID text box for the rest of the method and carries the ID
        ' taken from the session.
        Dim EscalationID As Object
        Dim myText As Object = FreeTextBox2.Text
        ' Contact logins never see this page; they are sent back to their own console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Dim ConsolePage As String = Session("ConsolePage")
            Response.Redirect(ConsolePage)
        End If
        ' A stored locale ID of zero counts as unset and leaves the session locale alone.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' A missing LoggedIn value means the session expired, and the query string tells the login
        ' page so.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' For non-administrators the load stops here; the handlers that change data check again.
        If Session("IsAdmin") = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must be an EasyAccess Administrator to view this page."")</script>")
            Exit Sub
        End If
        ' Besides the session flag, the stored agent status must not read 'Logged Out';
        ' StillLoggedIn makes that check.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        Dim rs As New ADODB.Recordset
        ' The lists are filled only when empty, so items restored from view state on a postback
        ' are not added a second time. The blank first item is the "nothing chosen" placeholder.
        If Modules.Items.Count < 1 Then
            Modules.Items.Add(" ")
            Dim biz As Object = CreateObject("EasyAccess.biz")
            ' Fetches up to 100 licensed module names in ascending order. Every biz call in this
            ' class also passes the login type, login ID and session ID.
            rs = biz.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is skipped on an empty recordset, and the loop then adds nothing.
            If rs.EOF <> True Then rs.MoveFirst()
            While Not rs.EOF
                Modules.Items.Add(rs.Fields("EAModule").Value)
                rs.MoveNext()
            End While
            rs.Close()
            biz = Nothing
            ' Fixed composite names follow the licensed ones. The "Approval, ..." entries match
            ' branches in CheckCriteria that append join conditions to the criteria.
            Modules.Items.Add("Approval")
            Modules.Items.Add("Approval, Change")
            Modules.Items.Add("Approval, Incident")
            Modules.Items.Add("Approval, Requisition")
            Modules.Items.Add("Approval, PurchaseOrder")
            Modules.Items.Add("Schedule")
            Modules.Items.Add("Asset, Schedule")
            Modules.Items.Add("Component, Schedule")
            Modules.Items.Add("Software, Schedule")
        End If
        If Keywords.Items.Count < 1 Then
            Keywords.Items.Add(" ")
            Keywords.Items.Add("$AssignedTo$")
            Keywords.Items.Add("$AssignedToGroup$")
            Keywords.Items.Add("$Manager$")
            Keywords.Items.Add("$Submitter$")
            Keywords.Items.Add("$ContactEMail$")
            Keywords.Items.Add("$Approver$")
            Keywords.Items.Add("$AssignedTo-MessageBoard$")
            Keywords.Items.Add("$AssignedToGroup-MessageBoard$")
            Keywords.Items.Add("$Manager-MessageBoard$")
            Keywords.Items.Add("$Submitter-MessageBoard$")
            Keywords.Items.Add("$Contact-MessageBoard$")
            Keywords.Items.Add("$GroupManager$")
            Keywords.Items.Add("$GroupLead$")
            Keywords.Items.Add("$Implementor$")
            Keywords.Items.Add("$ImplementorGroup$")
        End If

        ' Unit choices are added only on the first request. A saved unit such as "Hours" later
        ' replaces the text of the blank first item.
        If Not Page.IsPostBack Then
            EscalateAfterType.Items.Add(" ")
            EscalateAfterType.Items.Add("Minutes")
            EscalateAfterType.Items.Add("Hours")
            EscalateAfterType.Items.Add("Days")

            ' New rules default to the enabled choice.
            Enabled.SelectedIndex = 0
        End If
        ' DataGrid1_Click stores the clicked ID here and redirects. The record is therefore loaded
        ' only on that fresh, non-postback request, and later postbacks keep the user's edits.
        EscalationID = Session("RecordLockEscalationID")
        If Not EscalationID Is Nothing And Page.IsPostBack = False Then
            ' The ID is placed into the filter as a bare number.
            Dim AgentsWhere2 As String = "EscalationID = " & EscalationID
            Dim biz As Object = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Escalations", "*", AgentsWhere2, 200, "EscalationID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' If no row matches, the form stays blank and dbid stays empty, so a later save
            ' inserts a new rule.
            If rs.EOF = False Then
                ' Setting dbid marks the form as editing this record, so SaveEscalation_Click
                ' updates it instead of inserting.
                dbid.Text = EscalationID

                ' Each column is copied only when it is not DBNull, so a null column leaves its
                ' control with whatever it already held.
                If IsDBNull(rs.Fields("StartEscalationCriteria").Value) = False Then
                    EscalationStartCriteria.Text = rs.Fields("StartEscalationCriteria").Value
                End If
                If IsDBNull(rs.Fields("StopEscalationCriteria").Value) = False Then
                    EscalationStopCriteria.Text = rs.Fields("StopEscalationCriteria").Value
                End If
                If IsDBNull(rs.Fields("NotifyAfter").Value) = False Then
                    EscalateAfter.Text = rs.Fields("NotifyAfter").Value
                End If
                If IsDBNull(rs.Fields("NotifyAfterUnit").Value) = False Then
                    ' The stored unit overwrites the text of the blank first item, so it shows as
                    ' the default choice rather than selecting an existing entry.
                    EscalateAfterType.Items(0).Text = rs.Fields("NotifyAfterUnit").Value
                End If
                If IsDBNull(rs.Fields("NotifyWho").Value) = False Then
                    NotifyWhom.Text = rs.Fields("NotifyWho").Value
                End If
                If IsDBNull(rs.Fields("EscalationComment").Value) = False Then
                    Comment.Text = rs.Fields("EscalationComment").Value
                End If

                If IsDBNull(rs.Fields("EMailSubject").Value) = False Then
                    EmailSubject.Text = rs.Fields("EMailSubject").Value
                End If
                If IsDBNull(rs.Fields("EMailBody").Value) = False Then
                    FreeTextBox2.Text = rs.Fields("EMailBody").Value
                End If
                If IsDBNull(rs.Fields("EAModule").Value) = False Then
                    ' In the same way, the stored module becomes the text of the first item.
                    ' ClearEscalationInfo_Click and Yes_Click put the blank back.
                    Modules.Items(0).Text = rs.Fields("EAModule").Value
                End If
                If IsDBNull(rs.Fields("SetFieldIf").Value) = False Then
                    SetFieldIf.Text = rs.Fields("SetFieldIf").Value
                End If
                If IsDBNull(rs.Fields("SetField").Value) = False Then
                    SetField.Text = rs.Fields("SetField").Value
                End If
                If IsDBNull(rs.Fields("EAModule").Value) = False Then
                    Modules.Items(0).Text = rs.Fields("EAModule").Value
                End If
                ' Flags are stored as text, and the comparison is upper-cased. 'True', 'true' and
                ' 'TRUE' all check the box; any other text unchecks it.
                If IsDBNull(rs.Fields("Continuous").Value) = False Then
                    Dim UCaseCheck As Object = UCase(rs.Fields("Continuous").Value)
                    If UCaseCheck = "TRUE" Then
                        Continuous.Checked = True
                    Else
                        Continuous.Checked = False
                    End If
                End If
                If IsDBNull(rs.Fields("OneTime").Value) = False Then
                    Dim UCaseCheck As Object = UCase(rs.Fields("OneTime").Value)
                    If UCaseCheck = "TRUE" Then
                        OneTime.Checked = True
                    Else
                        OneTime.Checked = False
                    End If
                End If
                If IsDBNull(rs.Fields("SendEMailEnabled").Value) = False Then
                    Dim UCaseCheck As Object = UCase(rs.Fields("SendEMailEnabled").Value)
                    If UCaseCheck = "TRUE" Then
                        SendEMailAction.Checked = True
                    Else
                        SendEMailAction.Checked = False
                    End If
                End If
                If IsDBNull(rs.Fields("SetFieldEnabled").Value) = False Then
                    Dim UCaseCheck As Object = UCase(rs.Fields("SetFieldEnabled").Value)
                    If UCaseCheck = "TRUE" Then
                        SetFieldAction.Checked = True
                    Else
                        SetFieldAction.Checked = False
                    End If
                End If
                ' The same text rule applied to the radio list: 'TRUE' selects index 0 and
                ' anything else selects index 1.
                If IsDBNull(rs.Fields("Enabled").Value) = False Then
                    Dim UCaseCheck As Object = UCase(rs.Fields("Enabled").Value)
                    If UCaseCheck = "TRUE" Then
                        Enabled.SelectedIndex = 0
                    Else
                        Enabled.SelectedIndex = 1
                    End If
                End If

            End If
            rs.Close()
            biz = Nothing
        End If
        ' The page index is restored before BindData so the grid binds the page the user was on.
        If Not IsNothing(Session("EscalationsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("EscalationsPageIndex")
        End If
        BindData()
        ' The session holds the row's position within the current page, set from ItemIndex, not
        ' the escalation ID. That is why paging removes it.
        If Not IsNothing(Session("HighlightedEscalationID")) Then
            DataGrid1.SelectedIndex() = Session("HighlightedEscalationID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            ' The new button label signals that a save will modify the loaded record.
            SaveEscalation.Text = "Modify Esclalation"
        End If
        Exit Sub
ErrHandler:
    End Sub
    ''' <summary>
    ''' Stores the new page index so later loads keep it, and drops the highlight, whose row
    ''' position would point at a different record on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("EscalationsPageIndex")
        Session.Add("EscalationsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedEscalationID")

        BindData()
    End Sub
    ''' <summary>
    ''' Handles the ID column's command. It stores the row's data key as the record to load, its
    ''' position for highlighting and the current page, then redirects so Page_Load fills the form
    ''' on a non-postback request.
    ''' </summary>
    Sub DataGrid1_Click(ByVal Sender As Object, ByVal E As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If E.CommandName = "EscalationID_Click" Then
            Dim EscalationID As String
            ' DataKeys is indexed by row position within the page; the third row, for example,
            ' gives ItemIndex 2.
            EscalationID = DataGrid1.DataKeys.Item(E.Item.ItemIndex)
            Session.Remove("HighlightedEscalationID")
            Session.Add("HighlightedEscalationID", E.Item.ItemIndex)
            Session.Remove("RecordLockEscalationID")
            Session.Add("RecordLockEscalationID", EscalationID)
            Session.Remove("EscalationsPageIndex")
            Session.Add("EscalationsPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Escalations.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Reloads every escalation into DataGrid1 and updates the paging labels. It runs after each
    ''' change so the grid reflects saves and deletes.
    ''' </summary>
    Sub BindData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim rs As New ADODB.Recordset
        Dim biz As Object = CreateObject("EasyAccess.biz")
        ' The where clause "1=1" matches all rows, capped at 99999 and ordered by ID. RecordCount
        ' supplies the total shown in the label.
        rs = biz.EAGet("Escalations", "*", "1=1", 99999, "EscalationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim FoundRows As Object = rs.RecordCount

        Dim adp As New OleDbDataAdapter
        Dim dsItems As New DataSet
        Dim dc As BoundColumn
        ' This OleDbDataAdapter overload copies the ADO recordset into a DataTable named Results,
        ' which the grid can bind to.
        adp.Fill(dsItems, rs, "Results")

        ' Columns are added in code on each call, so they are cleared first; otherwise every bind
        ' would append another full set.
        DataGrid1.Columns.Clear()

        Dim Column As ButtonColumn
        Column = New ButtonColumn
        Column.HeaderText = "ID"
        Column.DataTextField = "EscalationID"
        ' This command name must match the string tested in DataGrid1_Click.
        Column.CommandName = "EscalationID_Click"
        Column.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(Column)

        dc = New BoundColumn
        dc.HeaderText = "Module"
        dc.DataField = "EAModule"
        DataGrid1.Columns.Add(dc)

        dc = New BoundColumn
        dc.HeaderText = "Start Criteria"
        dc.DataField = "StartEscalationCriteria"
        DataGrid1.Columns.Add(dc)

        ' This local hides the EscalateAfter text box inside BindData.
        Dim EscalateAfter As New BoundColumn
        EscalateAfter.HeaderText = "Escalate After"
        EscalateAfter.DataField = "NotifyAfter"
        DataGrid1.Columns.Add(EscalateAfter)

        dc = New BoundColumn
        dc.HeaderText = "Stop Criteria"
        dc.DataField = "StopEscalationCriteria"
        DataGrid1.Columns.Add(dc)

        dc = New BoundColumn
        dc.HeaderText = "Notify Whom"
        dc.DataField = "NotifyWho"
        DataGrid1.Columns.Add(dc)

        dc = New BoundColumn
        dc.HeaderText = "Enabled"
        dc.DataField = "Enabled"
        DataGrid1.Columns.Add(dc)

        DataGrid1.DataSource = dsItems.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and the page label are hidden and the count text is emptied.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            ' CurrentPageIndex is zero-based, so index 0 of 3 pages reads "Viewing Page 1 of 3".
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The arithmetic assumes 20 rows per page. Page index 2 gives 3*20-19 = 41, and with
            ' 20 rows shown the stop is 41+19 = 60, giving "Displaying 41-60 of N".
            Dim ResultStart As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim ResultStop As Integer = ResultStart + (DataGrid1.Items.Count - 1)
            NumFoundLabel.Text = "Displaying " & ResultStart & "-" & ResultStop & " of " & FoundRows & " Escalations Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        adp.Dispose()
        biz = Nothing
        Exit Sub
ErrHandler:
    End Sub

    Private Sub Agents_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notifications.Click
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub Escalations_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("escalations.aspx")
    End Sub

    Private Sub ServiceLevelAgreements_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
    End Sub

    ''' <summary>
    ''' Validates the form in a fixed order and stops at the first problem with a client-side
    ''' message box. Otherwise it writes the rule through the biz object and rebinds the grid.
    ''' </summary>
    Private Sub SaveEscalation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveEscalation.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim LoginID As String
        If IsNothing(Session("LoginID")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Non-administrators get no message, and nothing is saved.
        If Session("IsAdmin") = False Then Exit Sub
        If EscalationStartCriteria.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Escalation Start Criteria."")</script>")
            Exit Sub
        End If
        If EscalationStopCriteria.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Escalation Stop Criteria."")</script>")
            Exit Sub
        End If
        Dim AfterValue As Double
        ' The number is parsed with the invariant culture and float style, so "1.5" and "2" pass
        ' while "abc" and "1,5" fail. The text itself, not AfterValue, is what gets stored.
        If EscalateAfter.Text = "" Or Not Double.TryParse(EscalateAfter.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, AfterValue) Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Escalate After numeric value."")</script>")
            Exit Sub
        End If
        If EscalateAfterType.SelectedItem.Text = " " Or IsNothing(EscalateAfterType.SelectedItem) Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select the Escalate After Unit."")</script>")
            Exit Sub
        End If
        If Modules.SelectedItem.Text = " " Or IsNothing(Modules.SelectedItem) Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a Module for this Escalations."")</script>")
            Exit Sub
        End If
        ' At least one action is required, and each chosen action then requires its own fields
        ' below.
        If SendEMailAction.Checked = False And SetFieldAction.Checked = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select either the Send E-Mail or Set Field Action, or both."")</script>")
            Exit Sub
        End If
        If SendEMailAction.Checked = True Then
            If NotifyWhom.Text = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Notify Whom e-mail address."")</script>")
                Exit Sub
            End If
            If EmailSubject.Text = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""Please enter the E-Mail Subject."")</script>")
                Exit Sub
            End If
            If Trim(FreeTextBox2.Text) = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""Please enter the E-Mail Body."")</script>")
                Exit Sub
            End If
        End If
        If SetFieldAction.Checked = True Then
            If SetField.Text = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Set-Field value."")</script>")
                Exit Sub
            End If
            If SetFieldIf.Text = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Set Field If value."")</script>")
                Exit Sub
            End If
        End If
        ' Both criteria are tested against the chosen module before anything is written.
        ' CheckCriteria also returns False when it hits a trapped error, which blocks the save.
        If CheckCriteria(Modules.SelectedItem.Text, EscalationStartCriteria.Text) = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Start Criteria is invalid SQL Syntax. Please correct."")</script>")
            Exit Sub
        End If
        If CheckCriteria(Modules.SelectedItem.Text, EscalationStopCriteria.Text) = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Stop Criteria is invalid SQL Syntax. Please correct."")</script>")
            Exit Sub
        End If
        ' Each slot holds one "Column = value" assignment; slots 0 to 15 are set below and the
        ' rest stay Nothing. Text values are wrapped in quotes with embedded quotes doubled, so
        ' O'Brien becomes 'O''Brien'.
        Dim Fields(255) As Object 'Fields and their values
        Fields(0) = "StartEscalationCriteria = '" & Replace(EscalationStartCriteria.Text, "'", "''") & "'"
        If IsNothing(EscalationStopCriteria.Text) = False And EscalationStopCriteria.Text <> "" Then
            Fields(1) = "StopEscalationCriteria = '" & Replace(EscalationStopCriteria.Text, "'", "''") & "'"
        Else
            Fields(1) = "StopEscalationCriteria = ''"
        End If
        If IsNothing(Modules.SelectedItem) = False AndAlso Modules.SelectedItem.Text <> " " Then
            Fields(2) = "EAModule = '" & Replace(Modules.SelectedItem.Text, "'", "''") & "'"
        End If
        If IsNothing(EscalateAfter.Text) = False And EscalateAfter.Text <> "" Then
            ' NotifyAfter is written without quotes and relies on the numeric check above.
            Fields(3) = "NotifyAfter = " & EscalateAfter.Text
        End If
        If IsNothing(EscalateAfterType) = False And EscalateAfterType.SelectedItem.Text <> " " Then
            Fields(4) = "NotifyAfterUnit = '" & Replace(EscalateAfterType.SelectedItem.Text, "'", "''") & "'"
        End If
        ' Flags are stored as text literals that match the upper-cased comparison in Page_Load.
        If Enabled.SelectedIndex = 0 Then
            Fields(5) = "Enabled = 'TRUE'"
        Else
            Fields(5) = "Enabled = 'FALSE'"
        End If
        If SendEMailAction.Checked = True Then
            Fields(6) = "SendEMailEnabled = 'TRUE'"
        Else
            Fields(6) = "SendEMailEnabled = 'False'"
        End If
        If SetFieldAction.Checked = True Then
            Fields(7) = "SetFieldEnabled = 'TRUE'"
        Else
            Fields(7) = "SetFieldEnabled = 'FALSE'"
        End If
        If SetField.Text <> "" And IsNothing(SetField) = False Then
            Fields(8) = "SetField = '" & Replace(SetField.Text, "'", "''") & "'"
        Else
            Fields(8) = "SetField = ''"
        End If
        If SetFieldIf.Text <> "" And IsNothing(SetFieldIf) = False Then
            Fields(9) = "SetFieldIf = '" & Replace(SetFieldIf.Text, "'", "''") & "'"
        Else
            Fields(9) = "SetFieldIf = ''"
        End If
        If Continuous.Checked = True Then
            Fields(10) = "Continuous = 'TRUE'"
        Else
            Fields(10) = "Continuous = 'FALSE'"
        End If
        If OneTime.Checked = True Then
            Fields(11) = "OneTime = 'TRUE'"
        Else
            Fields(11) = "OneTime = 'FALSE'"
        End If
        ' A body lacking either <html> or </html> is wrapped, so "Hello" is stored as
        ' <html><body>Hello</body></html>. A body that has both tags is stored as entered.
        If Trim(FreeTextBox2.Text) <> "" Then
            If InStr(FreeTextBox2.Text, "<html>") > 0 And InStr(FreeTextBox2.Text, "</html>") > 0 Then
                Fields(12) = "EMailBody = '" & Replace(FreeTextBox2.Text, "'", "''") & "'"
            Else
                Fields(12) = "EMailBody = '<html><body>" & Replace(FreeTextBox2.Text, "'", "''") & "</body></html>'"
            End If
        Else
            Fields(12) = "EMailBody = ''"
        End If
        If EmailSubject.Text <> "" And IsNothing(EmailSubject) = False Then
            Fields(13) = "EMailSubject = '" & Replace(EmailSubject.Text, "'", "''") & "'"
        Else
            Fields(13) = "EMailSubject = ''"
        End If
        If NotifyWhom.Text <> "" And IsNothing(NotifyWhom) = False Then
            Fields(14) = "NotifyWho = '" & Replace(NotifyWhom.Text, "'", "''") & "'"
        Else
            Fields(14) = "NotifyWho = ''"
        End If
        If Comment.Text <> "" And IsNothing(Comment) = False Then
            Fields(15) = "EscalationComment = '" & Replace(Comment.Text, "'", "''") & "'"
        Else
            Fields(15) = "EscalationComment = ''"
        End If
        Dim ReturnValue As Object
        Dim EscalationID As Object
        Dim biz As Object = CreateObject("EasyAccess.biz")
        ' An empty dbid means a new rule. EASave's return value goes into dbid, so a second click
        ' updates the rule instead of inserting another copy.
        If dbid.Text = "" Then
            ReturnValue = biz.EASave("Escalations", "EscalationID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            dbid.Text = ReturnValue
        Else
            EscalationID = dbid.Text
            LoginID = Session("LoginID")
            ' Val turns the ID text into a number for the filter; "12", for example, becomes 12.
            ReturnValue = biz.EAUpdate(EscalationID, "Escalations", "EscalationID = " & Val(EscalationID), LoginID, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        biz = Nothing
        BindData()
        SaveEscalation.Text = "Modify Escalation"
        Exit Sub
ErrHandler:
        ' Response.Redirect ends the request by throwing ThreadAbortException, and this check
        ' keeps that case from writing the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.Write("<script language=""vbscript"">MsgBox(""The escalation could not be saved. Please check the values and try again."")</script>")
    End Sub

    ''' <summary>
    ''' Resets the form to new-rule defaults (send e-mail checked, one-time), forgets the loaded
    ''' record and highlight in the session, and redirects so the next request starts from a fresh
    ''' load. The page index is kept.
    ''' </summary>
    Private Sub ClearEscalationInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearEscalationInfo.Click
        dbid.Text = ""
        EscalationStartCriteria.Text = ""
        EscalationStopCriteria.Text = ""
        Modules.Items(0).Text = " "
        EscalationID.Text = ""
        EscalateAfter.Text = ""
        EscalateAfterType.SelectedIndex = 0
        Enabled.SelectedIndex = 0
        SendEMailAction.Checked = True
        SetFieldAction.Checked = False
        SetField.Text = ""
        SetFieldIf.Text = ""
        Continuous.Checked = False
        OneTime.Checked = True
        FreeTextBox2.Text = ""
        EmailSubject.Text = ""
        NotifyWhom.Text = ""
        Comment.Text = ""
        SaveEscalation.Text = "Save Escalation"
        ' If these keys stayed, the redirected load would reload and highlight the old record.
        Session.Remove("HighlightedEscalationID")
        Session.Remove("RecordLockEscalationID")
        Response.Redirect("Escalations.aspx")
    End Sub

    ''' <summary>
    ''' Second step of deletion. It removes the row whose ID is in dbid, clears the form to the same
    ''' defaults as ClearEscalationInfo_Click, restores the delete button and returns the grid to
    ''' its first page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        If Session("IsAdmin") = False Then Exit Sub

        Dim ReturnValue As Object
        Dim biz As Object = CreateObject("EasyAccess.biz")
        ' Yes becomes visible only after DeleteEscalation_Click has checked that dbid is not
        ' empty.
        ReturnValue = biz.EADelete("Escalations", "EscalationID = " & Val(dbid.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        dbid.Text = ""
        EscalateAfterType.Items(0).Text = " "
        EscalationStartCriteria.Text = ""
        EscalationStopCriteria.Text = ""
        Modules.Items(0).Text = " "
        EscalationID.Text = ""
        EscalateAfter.Text = ""
        EscalateAfterType.SelectedIndex = 0
        Enabled.SelectedIndex = 0
        SendEMailAction.Checked = True
        SetFieldAction.Checked = False
        SetField.Text = ""
        SetFieldIf.Text = ""
        Continuous.Checked = False
        OneTime.Checked = True
        FreeTextBox2.Text = ""
        EmailSubject.Text = ""
        NotifyWhom.Text = ""
        Comment.Text = ""

        SaveEscalation.Text = "Save Escalation"
        DeleteEscalation.Text = "Delete Escalation"
        DeleteEscalation.Enabled = True
        Yes.Visible = False
        No.Visible = False
        ' Paging restarts at 0 because, after the delete, the page the user was on may hold fewer
        ' rows or none.
        Session.Remove("EscalationsPageIndex")
        Session.Add("EscalationsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedEscalationID")
        Session.Remove("RecordLockEscalationID")

        BindData()
        Exit Sub
ErrHandler:
    End Sub

    ''' <summary>
    ''' Asks the biz object whether the criteria form a valid filter for the module, first appending
    ''' join conditions for composite names so the criteria can refer to both tables. For "Approval,
    ''' Incident" with "Incident.Priority = 1", the tested text becomes "Incident.Priority = 1 and
    ''' Incident.IncidentID &gt; 0 and Approval.EAModuleID = Incident.IncidentID and
    ''' Approval.EAModule = 'Incident'". Any other name passes the criteria through unchanged. A
    ''' trapped error leaves the result at its default, False.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim SQLWhere As String
        If EAModule = "Approval, Change" Then
            SQLWhere = Criteria & " and ( Change.ChangeID > 0 and Approval.EAModuleID = Change.ChangeID and Approval.EAModule = 'Change')"
        ElseIf EAModule = "Approval, Incident" Then
            SQLWhere = Criteria & " and  Incident.IncidentID > 0 and Approval.EAModuleID = Incident.IncidentID and Approval.EAModule = 'Incident'"
        ElseIf EAModule = "Approval, PurchaseOrder" Then
            SQLWhere = Criteria & " and  PurchaseOrder.PurchaseOrderID > 0 and Approval.EAModuleID = PurchaseOrder.PurchaseOrderID and Approval.EAModule = 'PurchaseOrder'"
        ElseIf EAModule = "Approval, Requisition" Then
            SQLWhere = Criteria & " and  Requisition.RequisitionID > 0 and Approval.EAModuleID = Requisition.RequisitionID and Approval.EAModule = 'Requisition'"
        ElseIf EAModule = "Approval, Task" Then
            SQLWhere = Criteria & " and Task.TaskID > 0 and Approval.EAModuleID = Task.TaskID and Approval.EAModule = 'Task'"
        ElseIf EAModule = "Approval, BCMRequest" Then
            SQLWhere = Criteria & " and  BCMRequest.BCMRequestID > 0 and Approval.EAModuleID = BCMRequest.BCMRequestID and Approval.EAModule = 'BCMRequest'"
        ElseIf EAModule = "Task, BCMRequest" Then
            SQLWhere = Criteria & " and  BCMRequest.BCMRequestID > 0 and Task.EAModuleID = BCMRequest.BCMRequestID and Task.EAModule = 'BCMRequest'"
        ElseIf EAModule = "Attribute, Incident" Then
            SQLWhere = Criteria & " and  Attribute.EAModuleID = Incident.IncidentID"
        Else
            SQLWhere = Criteria
        End If
        Dim biz As Object = CreateObject("EasyAccess.biz")
        ' Only SQLWhere is tested. SaveEscalation_Click stores the user's text without these
        ' joins.
        CheckCriteria = biz.CheckCriteria(EAModule, SQLWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        Exit Function
ErrHandler:
    End Function

    Private Sub SendEmailAction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If SendEMailAction.Checked = True Then

        End If
    End Sub

    ''' <summary>
    ''' Each handler of this pair sets the other box to the opposite value, so unchecking Continuous
    ''' checks OneTime and the reverse.
    ''' </summary>
    Private Sub Continuous_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Continuous.CheckedChanged
        If Continuous.Checked = True Then
            OneTime.Checked = False
        Else
            OneTime.Checked = True
        End If
    End Sub

    Private Sub OneTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OneTime.CheckedChanged
        If OneTime.Checked = True Then
            Continuous.Checked = False
        Else
            Continuous.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' First step of deletion. It refuses when no record is loaded; otherwise it disables itself,
    ''' shows the question as its label and reveals Yes and No.
    ''' </summary>
    Private Sub DeleteEscalation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteEscalation.Click
        If dbid.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select an Escalation to Delete."")</script>")
            Exit Sub
        End If
        DeleteEscalation.Text = "Are you sure?"
        DeleteEscalation.Enabled = False
        Yes.Visible = True
        No.Visible = True
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by undoing what DeleteEscalation_Click changed. The form and the
    ''' record stay as they were.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteEscalation.Text = "Delete Escalation"
        DeleteEscalation.Enabled = True
        Yes.Visible = False
        No.Visible = False
    End Sub
    ''' <summary>
    ''' Releases the record locks owned by this login and saves the agent status as 'Logged Out',
    ''' which StillLoggedIn later reads. Only then does it abandon the session, since both calls use
    ''' session values.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim ReturnValue As Object
        ' Quotes in the login ID are doubled so it fits inside the quoted literal.
        Dim RecordLockString As String = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Dim biz As Object = CreateObject("EasyAccess.biz")
        ReturnValue = biz.EADelete("RecordLock", RecordLockString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        Dim UserName As String = Replace(Session("LoginID"), "'", "''")
        biz = CreateObject("EasyAccess.biz")
        ReturnValue = biz.SaveAgentStatus(UserName, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrHandler:
    End Sub
    ''' <summary>
    ''' Reports whether the stored status of the current login is something other than 'Logged Out'.
    ''' It looks first in Agents by AgentID and, if no row is found, in LDAPLogin by LDAPLoginID. No
    ''' row in either table gives False. A null status gives False in Agents but True in LDAPLogin,
    ''' where only an explicit 'Logged Out' denies. A trapped error leaves the last assigned value,
    ''' False by default.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Dim rsLoginStatus As ADODB.Recordset
        Dim LoginIDLogEntry As String
        LoginIDLogEntry = Replace(Session("LoginID"), "'", "''")

        Dim biz As Object = CreateObject("EasyAccess.biz")
        rsLoginStatus = biz.EAGet("Agents", "Status", "AgentID ='" & LoginIDLogEntry & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsLoginStatus.EOF = True Then
            ' Set before the second lookup so that a trapped error there still yields False.
            StillLoggedIn = False
            rsLoginStatus.Close()
            biz = Nothing
            biz = CreateObject("EasyAccess.biz")
            rsLoginStatus = biz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginIDLogEntry & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsLoginStatus.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(rsLoginStatus.Fields("Status").Value) AndAlso rsLoginStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rsLoginStatus.MoveFirst()
            If IsDBNull(rsLoginStatus.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsLoginStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rsLoginStatus.Close()
        biz = Nothing
ErrHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrHandler:
    End Sub


    ''' <summary>
    ''' Sets a flag in the session before going to the search page; Remove then Add makes sure the
    ''' stored value is "True".
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton2_Click, with the Priority1Redirect flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Flags the incident page through the session before redirecting to it.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    ''' <summary>
    ''' Goes to the console page the session recorded for this login, the same value Page_Load uses
    ''' to turn Contacts away.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Dim RedirectPage As String
        RedirectPage = Session("ConsolePage")
        Response.Redirect(RedirectPage)
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click
        Response.Redirect("Agents.aspx")
    End Sub

    ''' <summary>
    ''' Replaces the Notify Whom text with the selected token rather than appending to it. Choosing
    ''' the blank first item sets the text to a single space.
    ''' </summary>
    Private Sub AddKeyword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddKeyword.Click
        NotifyWhom.Text = Keywords.SelectedItem.Text
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
