' Lets an administrator list, add, edit and delete status transitions, which are pairs of From and
' To statuses tied to a module. It also switches transition checking on or off for a module. All
' data goes through a COM object made with CreateObject("EasyAccess.biz"), whose methods return
' ADODB recordsets. BindData copies that recordset into a DataSet and binds it to DataGrid1. State
' between requests is kept in session: RecordLockStatusTransitionID names the record being edited,
' HighlightedStatusTransitionID the grid row to highlight, StatusTransitionsPageIndex the grid
' page, and LastPage the back target. Clicking a row, Save and Clear all redirect to this same
' page, so the next Page_Load runs as a fresh request and rebuilds the editor from session.
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Data.Odbc
Public Class StatusTransitions
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, in this order: redirect contact logins, record the back target, fill
    ''' the module list, load the locked record into the editor on a fresh request, then rebind the
    ''' grid at the saved page and highlight the saved row. When session Tracing is "False", any
    ''' error jumps to NoTrace and the rest of the load is skipped without a message.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        ' Both plain and LDAP contact logins are sent to their console page before any transition
        ' data is read.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' The referrer is saved only on the first request. Later postbacks would report this page
        ' itself, and GoBack would then go nowhere useful.
        ' A visit referred by this page itself keeps the earlier target.
        If Me.Page.IsPostBack = False Then
            ' Only the paths are compared, and the comparison ignores case. So a referrer of
            ' "/app/statustransitions.aspx?x=1" still counts as this page, and the older LastPage
            ' is kept.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                ' The old target is removed first, so a visit with no referrer leaves no LastPage,
                ' and GoBack then does nothing.
                Session.Remove("LastPage")
                If IsNothing(Request.UrlReferrer) = False Then
                    Session.Add("LastPage", Request.UrlReferrer.ToString)
                End If
            End If
        End If

        Dim bizObject
        Dim oRs1 As ADODB.Recordset
        oRs1 = New ADODB.Recordset

        ' The Count check stops the three entries from being added twice when the list already
        ' holds items on a postback. The blank first entry stands for "no module chosen".
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Change")
        End If

        ' Only a fresh request with a locked ID fills the editor. That fresh request is the
        ' self-redirect made by DataGrid1_Click, so postbacks do not overwrite what the user has
        ' typed.
        If IsNothing(Session("RecordLockStatusTransitionID")) = False And Me.Page.IsPostBack = False Then
            Dim strSQL As [String]
            strSQL = "StatusTransitionID = " & Session("RecordLockStatusTransitionID")
            bizObject = CreateObject("EasyAccess.biz")
            oRs1 = bizObject.EAGet("StatusTransition", "*", strSQL, 200, "StatusTransitionID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            ' When no record matches the ID, the editor is left empty, but the Save caption still
            ' switches to Modify.
            If Not oRs1.EOF Then

                DBID.Text = oRs1.Fields("StatusTransitionID").Value

                ' The stored status is not looked up among the list items. Instead the first item,
                ' created blank if the list is empty, is selected and its text replaced with the
                ' stored value. The list then shows only that value until a module change refills
                ' it.
                If Not IsDBNull(oRs1.Fields("FromStatus").Value) Then
                    If FromStatus.Items.Count < 1 Then
                        FromStatus.Items.Add("")
                    End If
                    FromStatus.SelectedIndex = 0
                    FromStatus.SelectedItem.Text = oRs1.Fields("FromStatus").Value
                End If

                If Not IsDBNull(oRs1.Fields("ToStatus").Value) Then
                    If ToStatus.Items.Count < 1 Then
                        ToStatus.Items.Add("")
                    End If
                    ToStatus.SelectedIndex = 0
                    ToStatus.SelectedItem.Text = oRs1.Fields("ToStatus").Value
                End If

                If Not IsDBNull(oRs1.Fields("EAModule").Value) Then
                    ' The blank first module entry is renamed to the record's module. For a
                    ' "Change" record the list reads "Change, Incident, Change", with the first
                    ' entry selected.
                    EAModule.Items(0).Text = oRs1.Fields("EAModule").Value
                    EAModule.SelectedIndex = 0
                End If

            End If
            oRs1.Close()
            oRs1 = Nothing
            ' Only the caption changes here; SaveAssociationType_Click chooses insert or update
            ' from DBID.Text, not from this text.
            SaveAssociationType.Text = "Modify Status Transition"
        End If

        ' The page index must be restored before BindData, because DataBind uses CurrentPageIndex
        ' to pick which rows are shown.
        If IsNothing(Session("StatusTransitionsPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("StatusTransitionsPageIndex")
        End If
        BindData()

        ' The stored value is a row position within the current page (ItemIndex), not a record ID.
        ' It is applied after BindData so that the row exists; paging removes it so it is not
        ' applied to another page's rows.
        If IsNothing(Session("HighlightedStatusTransitionID")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedStatusTransitionID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If
NoTrace:
    End Sub

    ''' <summary>
    ''' Any error raised by the redirect is swallowed by the handler label.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ErrorInProcedure
        Response.Redirect("ChangePassword.aspx")
ErrorInProcedure:
    End Sub

    ''' <summary>
    ''' Removing and then adding replaces any earlier value of the flag before Search.aspx is
    ''' loaded.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Does nothing when Page_Load found no usable referrer.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If IsNothing(Session("LastPage")) = False Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo NoTrace
        ' Abandoning the session also drops the edit, highlight and paging keys this page keeps.
        Session.Abandon()
        Response.Redirect("Login.aspx")
NoTrace:
    End Sub

    ''' <summary>
    ''' Stores the new page so that Page_Load restores it, and drops the highlight because that row
    ''' position belonged to the previous page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("StatusTransitionsPageIndex")
        Session.Add("StatusTransitionsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedStatusTransitionID")
        BindData()
    End Sub

    ''' <summary>
    ''' Responds to the ID button column that BindData adds with CommandName
    ''' "StatusTransitionID_Click". It saves the row's key and position in session, then redirects
    ''' so that Page_Load loads the record as a fresh request.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "StatusTransitionID_Click" Then
            Dim strKey As String
            strKey = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockStatusTransitionID")
            Session.Add("RecordLockStatusTransitionID", strKey)
            Session.Remove("HighlightedStatusTransitionID")
            Session.Add("HighlightedStatusTransitionID", e.Item.ItemIndex)
            Response.Redirect("StatusTransitions.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Fetches up to 1000 transitions ordered by module and then From status, and copies them into
    ''' a DataSet. It rebuilds the grid's columns on every call, binds, and sets the page and count
    ''' labels.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        Dim iStart As Integer
        Dim iFinish As Integer
        Dim rc As Object

        Dim bizObject As Object, rs As ADODB.Recordset
        rs = New ADODB.Recordset

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("StatusTransition", "*", "1=1", 1000, "EAModule, FromStatus Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The recordset's count is kept for the "of N" total, because the grid itself holds only
        ' the current page.
        rc = rs.RecordCount

        Dim da As New OleDbDataAdapter
        Dim ds As New DataSet
        ' OleDbDataAdapter.Fill accepts an ADODB recordset and copies its rows into a table named
        ' "Results", which becomes ds.Tables(0).
        da.Fill(ds, rs, "Results")

        ' BindData runs on every load and after a delete, so the columns are cleared first;
        ' otherwise each call would add another set.
        DataGrid1.Columns.Clear()
        Dim button As New ButtonColumn
        button.HeaderText = "ID"
        button.DataTextField = "StatusTransitionID"
        button.CommandName = "StatusTransitionID_Click"
        button.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(button)

        Dim bcFromStatus As New BoundColumn
        bcFromStatus.HeaderText = "From Status"
        bcFromStatus.DataField = "FromStatus"
        DataGrid1.Columns.Add(bcFromStatus)

        Dim bcToStatus As New BoundColumn
        bcToStatus.HeaderText = "To Status"
        bcToStatus.DataField = "ToStatus"
        DataGrid1.Columns.Add(bcToStatus)

        Dim bcEAModule As New BoundColumn
        bcEAModule.HeaderText = "EAModule"
        bcEAModule.DataField = "EAModule"
        DataGrid1.Columns.Add(bcEAModule)

        DataGrid1.DataSource = ds.Tables(0)

        DataGrid1.DataBind()

        ' Items.Count is the number of rows on the current page, so zero here means the query
        ' returned no rows.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the session search criteria start with "1=2", the empty result is shown with no
            ' message at all.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Status Transistions found."
                NumFoundLabel.ForeColor = Color.White
            End If

        Else

            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White

            DataGrid1.Visible = True

            ' Assumes 20 rows per page. On the third page (index 2) with 7 rows, iStart = 3*20-19
            ' = 41 and iFinish = 41+7-1 = 47, giving "Displaying 41-47 of rc".
            iStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            iFinish = iStart + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & iStart & "-" & iFinish & " of " & rc & " Transitions Found"
            NumFoundLabel.ForeColor = Color.White

        End If

        da.Dispose()
        bizObject = Nothing
NoTrace:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Empties the editor, drops the edit, highlight and page keys, and redirects. The reload is
    ''' therefore a fresh request with no record loaded, and the grid starts on page one.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        ' Each list is reset only when it has a selected item. Item 0 is reselected and its text
        ' blanked; the other items stay.
        If IsNothing(ToStatus.SelectedItem) = False Then
            ToStatus.SelectedIndex = 0
            ToStatus.SelectedItem.Text = ""
        End If

        If IsNothing(FromStatus.SelectedItem) = False Then
            FromStatus.SelectedIndex = 0
            FromStatus.SelectedItem.Text = ""
        End If

        If IsNothing(EAModule.SelectedItem) = False Then
            EAModule.SelectedIndex = 0
            EAModule.SelectedItem.Text = ""
        End If

        DBID.Text = ""

        Session.Remove("HighlightedStatusTransitionID")
        Session.Remove("RecordLockStatusTransitionID")
        Session.Remove("StatusTransitionsPageIndex")
        Session.Remove("HighlightedStatusTransitionID")
        SaveAssociationType.Text = "Save Status Transition"
        DeleteAssociationType.Text = "Delete Status Transition"
        Yes.Enabled = False
        No.Enabled = False

        Response.Redirect("StatusTransitions.aspx")

    End Sub

    ''' <summary>
    ''' Checks From, To and module in that order, stopping at the first one missing with a browser
    ''' message. It then inserts or updates the record, resets the editor and session keys, and
    ''' redirects back to this page.
    ''' </summary>
    Private Sub SaveAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAssociationType.Click
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        Dim strFields(255)
        Dim bizObject, rc As Object

        If IsNothing(FromStatus.SelectedItem) = True OrElse Len(Trim(FromStatus.SelectedItem.Text)) = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the From Status."")</script>")
            Exit Sub
        End If

        If IsNothing(ToStatus.SelectedItem) = True OrElse Len(Trim(ToStatus.SelectedItem.text)) = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the To Status."")</script>")
            Exit Sub
        End If

        If Not Trim(EAModule.SelectedItem.Text) = "" Then
            ' Each field is sent as "Column = 'text'" with single quotes doubled, so From status
            ' O'Neil becomes FromStatus = 'O''Neil'.
            strFields(0) = "FromStatus = '" & Replace(FromStatus.SelectedItem.Text, "'", "''") & "'"
            strFields(1) = "ToStatus = '" & Replace(ToStatus.SelectedItem.Text, "'", "''") & "'"
            strFields(2) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
        Else
            Response.Write("<script language=""vbscript"">MsgBox(""Please select the EAModule this Status Transition is for."")</script>")
            Exit Sub
        End If

        Dim DBID1

        bizObject = CreateObject("EasyAccess.biz")

        ' An empty DBID means a new record. The value EASave returns is taken as the new ID and
        ' shown in DBID.
        If Trim(DBID.Text) = "" Then
            rc = bizObject.EASave("StatusTransition", "StatusTransitionID", strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID1 = rc
            DBID.Text = DBID1
        Else
            DBID1 = DBID.Text
            Dim iContactID As String = Session("LoginID")
            ' The filter uses Val, so "12" gives StatusTransitionID = 12 and text that does not
            ' start with a number gives 0.
            rc = bizObject.EAupdate(DBID1, "StatusTransition", "StatusTransitionID = " & Val(DBID1), iContactID, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        bizObject = Nothing

        If IsNothing(ToStatus.SelectedItem) = False Then
            ToStatus.SelectedIndex = 0
            ToStatus.SelectedItem.Text = ""
        End If

        If IsNothing(FromStatus.SelectedItem) = False Then
            FromStatus.SelectedIndex = 0
            FromStatus.SelectedItem.Text = ""
        End If

        If IsNothing(EAModule.SelectedItem) = False Then
            EAModule.SelectedIndex = 0
            EAModule.SelectedItem.Text = ""
        End If

        DBID.Text = ""

        Session.Remove("HighlightedStatusTransitionID")
        Session.Remove("RecordLockStatusTransitionID")
        Session.Remove("StatusTransitionsPageIndex")
        Session.Remove("HighlightedStatusTransitionID")
        SaveAssociationType.Text = "Save Status Transition"
        DeleteAssociationType.Text = "Delete Status Transition"
        Yes.Enabled = False
        No.Enabled = False

        ' Response.Redirect aborts the thread. When Tracing is "False", that abort lands in the
        ' NoTrace handler below, which must ignore it so a successful save shows no failure
        ' message.
        Response.Redirect("StatusTransitions.aspx")

NoTrace:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Status Transition could not be saved."")</script>")
        End If
    End Sub

    ''' <summary>
    ''' The first step of a two-step delete. It only asks for confirmation by disabling this button
    ''' and enabling Yes and No; Yes_Click does the deletion.
    ''' </summary>
    Private Sub DeleteAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociationType.Click
        If Trim(DBID.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a Status Transition to Delete."")</script>")
            Exit Sub
        End If
        DeleteAssociationType.Text = "Are You Sure?"
        DeleteAssociationType.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    ''' <summary>
    ''' Deletes the record whose ID is in DBID, resets the editor and session keys, and rebinds in
    ''' place without a redirect.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo NoTrace
        Dim bizObject, rc
        bizObject = CreateObject("EasyAccess.biz")
        rc = bizObject.EADelete("StatusTransition", "StatusTransitionID = " & Val(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        FromStatus.SelectedIndex = 0
        FromStatus.SelectedItem.Text = ""
        ToStatus.SelectedIndex = 0
        ToStatus.SelectedItem.Text = ""
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedStatusTransitionID")
        Session.Remove("RecordLockStatusTransitionID")
        Session.Remove("StatusTransitionsPageIndex")
        ' The grid returns to page 0 before rebinding, so a delete that removes the last page's
        ' only row cannot leave CurrentPageIndex past the last page.
        DataGrid1.CurrentPageIndex = 0
        SaveAssociationType.Text = "Save Status Transition"
        DeleteAssociationType.Text = "Delete Status Transition"
        Yes.Enabled = False
        No.Enabled = False
        BindData()
NoTrace:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation step and restores the Delete button.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociationType.Text = "Delete Status Transition"
        DeleteAssociationType.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    Private Sub StatusButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusButton.Click
        Response.Redirect("Status.aspx")
    End Sub

    ''' <summary>
    ''' Refills both status lists from getStatusList for the newly chosen module. It then reads the
    ''' module's StatusTransition flag to set the caption of the enable/disable button.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        Dim bizObject
        Dim oRs As ADODB.Recordset
        oRs = New ADODB.Recordset

        ' The status lists are cleared and refilled, so they always hold the statuses of the
        ' module now chosen.
        ToStatus.Items.Clear()
        ' Both lists are emptied here, so the Count checks below always pass and both lists are
        ' rebuilt.
        FromStatus.Items.Clear()
        If ToStatus.Items.Count < 1 Then
            ToStatus.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' The status list is fetched once for each list, so a module change makes two calls to
            ' getStatusList.
            oRs = bizObject.getStatusList(EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If Not oRs.EOF Then
                oRs.MoveFirst()
            End If
            Do While Not oRs.EOF
                ToStatus.Items.Add(oRs.Fields("Status").Value)
                oRs.MoveNext()
            Loop
            oRs.Close()
            bizObject = Nothing
        End If

        If FromStatus.Items.Count < 1 Then
            FromStatus.Items.Add(" ")
            ' Only the From list gets the fixed "Initial Create" entry, placed after its blank
            ' first item.
            FromStatus.Items.Add("Initial Create")
            bizObject = CreateObject("EasyAccess.biz")
            oRs = bizObject.getStatusList(EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If Not oRs.EOF Then
                oRs.MoveFirst()
            End If
            Do While Not oRs.EOF
                FromStatus.Items.Add(oRs.Fields("Status").Value)
                oRs.MoveNext()
            Loop
            oRs.Close()
            bizObject = Nothing
        End If

        If Not Trim(EAModule.SelectedItem.Text) = "" Then
            bizObject = CreateObject("EasyAccess.biz")
            ' Only the exact value "Enabled" leads to a "Disable ..." caption; any other value
            ' offers "Enable ...". When the module has no row, the caption is left unchanged.
            oRs = bizObject.eaget("EAModule", "StatusTransition", "EAModule='" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 9999, "StatusTransition Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            If Not oRs.EOF Then
                oRs.MoveFirst()
                If (oRs.Fields("StatusTransition").Value) = "Enabled" Then
                    EnableTransitions.Text = "Disable " & EAModule.SelectedItem.Text & " Status Transitions"
                    EnableTransitions.Enabled = True
                Else
                    EnableTransitions.Text = "Enable " & EAModule.SelectedItem.Text & " Status Transitions"
                    EnableTransitions.Enabled = True
                End If
            End If
            oRs.Close()
            bizObject = Nothing
        Else
            ' With no module chosen there is nothing to toggle, so the button is disabled.
            EnableTransitions.Text = "Enable Status Transitions"
            EnableTransitions.Enabled = False
        End If


NoTrace:
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Chooses the direction from the button caption, so the caption must match the stored flag as
    ''' set by EAModule_SelectedIndexChanged. For example, "Disable Incident Status Transitions"
    ''' writes 'Disabled' for Incident and flips the caption to "Enable Incident Status
    ''' Transitions".
    ''' </summary>
    Protected Sub EnableTransitions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EnableTransitions.Click

        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        ' Without a chosen module the update would have no target, so the click is ignored.
        If IsNothing(EAModule.SelectedItem) = True Then Exit Sub
        If Trim(EAModule.SelectedItem.Text) = "" Then Exit Sub

        If InStr(EnableTransitions.Text, "Disable") > 0 Then
            Dim eaConnector2, rc2
            eaConnector2 = CreateObject("EasyAccess.biz")
            rc2 = eaConnector2.EASQL("Update EAModule Set StatusTransition = 'Disabled' where EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            eaConnector2 = Nothing
            EnableTransitions.Text = "Enable " & EAModule.SelectedItem.Text & " Status Transitions"
        Else
            Dim eaConnector2, rc2
            eaConnector2 = CreateObject("EasyAccess.biz")
            rc2 = eaConnector2.EASQL("Update EAModule Set StatusTransition = 'Enabled' where EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            eaConnector2 = Nothing
            EnableTransitions.Text = "Disable " & EAModule.SelectedItem.Text & " Status Transitions"
        End If

NoTrace:
    End Sub

End Class
