''' <summary>
''' Serves a page where a signed-in user lists, searches, creates, edits and deletes notepad entries
''' through the EasyAccess.biz COM object. Page_Load checks the login and fills the form from the
''' note whose ID is held in Session("RecordLockNotePadID"). It then calls BindData, which rebuilds
''' the grid from the where-clause kept in Session("NotepadSearchCriteria"). Grid clicks, saves and
''' clears store IDs or row indexes in session and redirect back here, so the next Page_Load redraws
''' the form from that state. Navigation handlers copy unsaved fields into NotePad_ session keys,
''' which RestoreDirtyData writes back on the next first load. Deleting takes two clicks:
''' DeleteNote_Click arms Yes and No, and Yes_Click removes the note.
''' </summary>
Public Class Notepad
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeNotePad()
        ' Sets the page's control ID to "Notification"; Page_Init calls this before Load runs.
        Me.ID = "Notification"
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeNotePad()
    End Sub

#End Region

    ''' <summary>
    ''' Builds the page on each request: session and login checks, then form defaults, the locked
    ''' note on a first load, the grid and the highlighted row. On postback this runs before the
    ''' clicked button's handler, so the grid is already bound when handlers such as Search_Click
    ''' bind it again.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Tracing is "False", any runtime error jumps to L0 and becomes a redirect to
        ' Exceptions.aspx; with any other value, errors are raised as usual.
        If Session("Tracing") = "False" Then On Error GoTo L0
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped; any other value becomes the session's locale
            ' identifier.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        Dim IncidentData, PullNotePadID As Object
        Dim Recordset1 As ADODB.Recordset
        Recordset1 = New ADODB.Recordset
        ' A missing LoggedIn key sends the user to Login.aspx with SessionTimeout=True, and
        ' Response.Redirect ends the request so nothing below runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Even with a live session, StillLoggedIn consults the Agents and LDAPLogin tables, so a
        ' "Logged Out" status there forces a fresh login.
        If StillLoggedIn() <> True Then
            Response.Redirect("Login.aspx")
        End If
        '---Display Agent Name on main page
        Label1.Text = "Notes for " & Session("LoginID")
        'Populate Agents DropDown Box
        If NoteAgent.Items.Count < 1 Then
            NoteAgent.Items.Clear()
            NoteAgent.Items.Add("Global")
            NoteAgent.Items.Add(Session("LoginID"))
        End If
        ' Items(0) of Enabled stands for an enabled note (saved as 'Y') and Items(1) for a
        ' disabled one; the first is the default on a fresh load.
        If Me.Page.IsPostBack = False Then
            Enabled.Items(0).Selected = True
        End If
        ' Fields saved by SaveDirtyData before leaving the page are put back on a first load. The
        ' locked-note load below runs after this and overwrites any field that has a non-null
        ' value in the record.
        If Me.Page.IsPostBack = False Then
            RestoreDirtyData()
        End If
        '***********Check if Record Lock is enabled, if so show the locked note
        PullNotePadID = Session("RecordLockNotePadID")
        ' A note ID set by a grid click or a save is loaded only on a first load, so edits typed
        ' before a postback are not replaced by the stored values.
        If PullNotePadID Is Nothing = False And Me.Page.IsPostBack = False Then
            IncidentData = CreateObject("EasyAccess.biz")
            ' Requests every column of the note whose NotepadID equals the stored ID, with 99999
            ' and "NotepadID" as the remaining query arguments. Like each EasyAccess call here, it
            ' passes the login type, the login ID and the session ID.
            Recordset1 = IncidentData.EAget("Notepad", "*", "NotepadID = " & PullNotePadID, 99999, "NotepadID", Session("LoginType"), Session("LoginID"),
            Session.SessionID)
            If Recordset1.EOF = False Then
                ' Each column is copied only when it is not DBNull, so a null field leaves the
                ' control's current text in place.
                If IsDBNull(Recordset1.Fields("NotepadDate").Value) = False Then
                    NoteDate.Text = Recordset1.Fields("NotepadDate").Value
                End If
                If IsDBNull(Recordset1.Fields("NoteDescription").Value) = False Then
                    Description.Text = Recordset1.Fields("NoteDescription").Value
                End If
                If IsDBNull(Recordset1.Fields("Agent").Value) = False Then
                    ' The agent is matched by text; when no list item carries that text,
                    ' FindByText returns Nothing, IndexOf gives -1 and that becomes the
                    ' SelectedIndex.
                    NoteAgent.SelectedIndex = NoteAgent.Items.IndexOf(NoteAgent.Items.FindByText(Recordset1.Fields("Agent").Value))
                End If
                If IsNothing(Recordset1.Fields("NoteEnable").Value) = False Then
                    ' Any stored value other than "Y" selects the second Enabled item.
                    If Recordset1.Fields("NoteEnable").Value = "Y" Then
                        Enabled.Items(0).Selected = True
                    Else
                        Enabled.Items(1).Selected = True
                    End If
                End If
                If IsDBNull(Recordset1.Fields("NoteValue").Value) = False Then
                    NoteValue.Text = Recordset1.Fields("NoteValue").Value
                End If
                If IsDBNull(Recordset1.Fields("NotepadID").Value) = False Then
                    ' DBID holds the record ID in the form. SaveNotepad_Click uses an empty DBID
                    ' to choose insert over update, and Yes_Click uses DBID to pick the row to
                    ' delete.
                    DBID.Text = Recordset1.Fields("NotepadID").Value
                End If
            End If
            Recordset1.Close()
            IncidentData = Nothing
            ' The caption shows that saving will update the loaded note rather than add a new one.
            SaveNotepad.Text = "Modify Note"
        End If
        'If page is not loaded for search or a line click then set default search
        If Me.Page.IsPostBack = False And IsNothing(Session("NotePadInitialLoad")) Then
            Session.Remove("NotePadSearchCriteria")
            Session.Add("NotePadSearchCriteria", "Agent = 'Global' OR Agent = " & " '" & Replace(Session("LoginID"), "'", "''") & "'")
            Session.Add("NotePadInitialLoad", True)
        End If
        ' The grid page chosen in DataGrid1_Paged survives redirects through this key; it must be
        ' set before BindData so that the bind shows that page.
        If IsNothing(Session("NotepadPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("NotepadPageIndex")
        End If
        BindData()
        ' HighlightedNotePadID holds a row index within the current grid page, stored by
        ' DataGrid1_Click, not a note ID. It is applied after BindData because SelectedItem exists
        ' only once rows are bound.
        If IsNothing(Session("HighlightedNotePadID")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedNotePadID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            SaveNotepad.Text = "Modify Note"
        End If

' Normal flow also reaches here with Err.Number 0 and does nothing. Response.Redirect ends a
' request with a ThreadAbortException, which this handler would otherwise catch, so that exception
' is excluded. Only other errors go to Exceptions.aspx, with code, source and message URL-encoded.
L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub

    ''' <summary>
    ''' Keeps the new page index in session so later Page_Load calls reuse it. It also drops the
    ''' highlighted row index, which points into the old page's rows.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("NotepadPageIndex")
        Session.Add("NotepadPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedNotePadID")
        BindData()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid: it picks a where-clause, fetches notes by descending NotepadID, copies
    ''' them into a DataSet and HTML-encodes the text columns. It then recreates the four columns,
    ''' binds, and sets the paging and count labels.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo L0
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If
        Dim odConn As System.Data.OleDb.OleDbDataAdapter
        Dim IncidentView As Object
        Dim Recordset1 As ADODB.Recordset
        Dim dsData As System.Data.DataSet
        Dim LastCol, LastCol2, LastCol4 As System.Web.UI.WebControls.BoundColumn
        Dim buttonColumn1 As System.Web.UI.WebControls.ButtonColumn
        Dim SearchClause As String
        Dim Count As Object
        Dim FirstNum, LastNum As Integer
        Recordset1 = New ADODB.Recordset
        ' Search_Click and Page_Load keep the clause in session; without one, this falls back to
        ' Global notes plus the user's own.
        If Not IsNothing(Session("NotepadSearchCriteria")) Then
            SearchClause = Session("NotepadSearchCriteria")
        Else
            SearchClause = "Agent = 'Global' Or Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If
        IncidentView = CreateObject("EasyAccess.biz")

        ' The "Available NotePads" view ignores the search clause and asks only for rows whose
        ' NotepadID is empty or Null.
        If Session("ShowInDatagrid") = "Available NotePads" Then
            Recordset1 = IncidentView.EAGet("Notepad", "*", "NotepadID = '' or NotepadID is Null", 9999, "NotepadID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            Recordset1 = IncidentView.EAGet("Notepad", "*", SearchClause, 9999, "NotepadID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        ' RecordCount is read before the recordset is handed to the adapter and is shown as the
        ' total in NumFoundLabel.
        Count = Recordset1.RecordCount
        odConn = New System.Data.OleDb.OleDbDataAdapter
        dsData = New System.Data.DataSet
        ' OleDbDataAdapter.Fill accepts an ADO Recordset as its source and loads it into a table
        ' named Results, which is Tables(0) below.
        odConn.Fill(dsData, Recordset1, "Results")
        ' Values are HTML-encoded before binding so that markup in a note shows as text in the
        ' bound columns. Appending "" turns DBNull into an empty string for HtmlEncode.
        For Each NoteRow As System.Data.DataRow In dsData.Tables(0).Rows
            NoteRow("Agent") = Server.HtmlEncode(NoteRow("Agent") & "")
            NoteRow("NoteDescription") = Server.HtmlEncode(NoteRow("NoteDescription") & "")
            NoteRow("NoteValue") = Server.HtmlEncode(NoteRow("NoteValue") & "")
        Next
        ' Columns are added in code, so clearing first keeps repeated binds in one request from
        ' stacking duplicate columns.
        DataGrid1.Columns.Clear()

        ' The ID column is a button column; its CommandName NotePadID_Click is what
        ' DataGrid1_Click tests for when a row is chosen.
        buttonColumn1 = New System.Web.UI.WebControls.ButtonColumn
        buttonColumn1.HeaderText = "ID"
        buttonColumn1.DataTextField = "NotepadID"
        buttonColumn1.CommandName = "NotePadID_Click"
        buttonColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(buttonColumn1)

        LastCol = New System.Web.UI.WebControls.BoundColumn
        LastCol.HeaderText = "Agent"
        LastCol.DataField = "Agent"
        DataGrid1.Columns.Add(LastCol)

        LastCol2 = New System.Web.UI.WebControls.BoundColumn
        LastCol2.HeaderText = "Description"
        LastCol2.DataField = "NoteDescription"
        DataGrid1.Columns.Add(LastCol2)

        LastCol4 = New System.Web.UI.WebControls.BoundColumn
        LastCol4.HeaderText = "Value"
        LastCol4.DataField = "NoteValue"
        DataGrid1.Columns.Add(LastCol4)

        DataGrid1.DataSource = dsData.Tables(0)
        DataGrid1.DataBind()
        ' With no rows, the grid and the page label are hidden and the count text is blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            PageLabel1.Text = "Viewing Page " & CStr(DataGrid1.CurrentPageIndex + 1) & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The numbering assumes 20 rows per page. On page index 2, FirstNum is (3*20)-19 = 41,
            ' and with 7 rows shown LastNum is 41+6 = 47, giving "Displaying 41-47 of N".
            FirstNum = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastNum = FirstNum + (DataGrid1.Items.Count - 1)
            NumFoundLabel.Text = "Displaying " & CStr(FirstNum) & "-" & CStr(LastNum) & " of " & Count & " Notes Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        odConn.Dispose()
        IncidentView = Nothing

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("NotePad.aspx")
    End Sub
    ''' <summary>
    ''' Checks the description and builds five 'Column = value' SQL fragments. It inserts when DBID
    ''' is empty and updates otherwise, then redirects so Page_Load redraws the form and grid from
    ''' session.
    ''' </summary>
    Private Sub SaveNotepad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveNotepad.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        ' NoteData has room for 256 entries, but only indexes 0 to 4 are filled; the rest stay
        ' Nothing when the array is passed to EASave or EAUpdate.
        Dim NoteData(255), bizObject, NoteRecordID, NoteDBID, xQuery As Object
        Dim NewDate, xNoteAgent As String
        Dim UpdateResult As Long
        ' A blank or space-only description stops the save with a client-side VBScript message box
        ' written straight into the response.
        If Trim(Description.Text).Length = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the a Description for this note"")</script>")
            Exit Sub
        End If

        '**************************************
        'Set Note Siting Data
        '**************************************
        If Enabled.Items(0).Selected = True Then
            NoteData(0) = "NoteEnable = 'Y'"
        Else
            NoteData(0) = "NoteEnable = 'N'"
        End If

        ' Only text that IsDate accepts is stored as a date; anything else sets the column to
        ' Null.
        If Trim(NoteDate.Text).Length <> 0 And IsDate(NoteDate.Text) = True Then
            ' The date is rebuilt as year-month-day hour:minute:second with no zero padding, so a
            ' time of five past two with nine seconds becomes 14:5:9.
            NewDate = CStr(Year(NoteDate.Text)) & "-" & CStr(Month(NoteDate.Text)) & "-" & CStr(Day(NoteDate.Text)) & " " & CStr(Hour(NoteDate.Text)) & ":" & CStr(Minute(NoteDate.Text)) & ":" & CStr(Second(NoteDate.Text))
            NoteData(1) = "NotepadDate = '" & NewDate & "'"
        Else
            NoteData(1) = "NotepadDate = Null"
        End If
        ' Each text value is trimmed and its apostrophes doubled so that it fits inside a
        ' single-quoted SQL literal.
        NoteData(2) = "NoteDescription = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        NoteData(3) = "Agent = '" & Replace(Trim(NoteAgent.SelectedItem.Text), "'", "''") & "'"
        NoteData(4) = "NoteValue = '" & Replace(Trim(NoteValue.Text), "'", "''") & "'"

        If DBID.Text = "" Then
            '*************************************
            'New Note Entry
            '*************************************
            bizObject = CreateObject("EasyAccess.biz")
            ' EASave receives the table, the key column name and the fragments; its return value
            ' is taken as the new note's ID.
            NoteDBID = bizObject.EASave("Notepad", "NotepadID", NoteData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            DBID.Text = NoteDBID
            Session.Remove("RecordLockNotePadID")
            ' Locking the new ID makes the next Page_Load reload this note into the form in Modify
            ' mode.
            Session.Add("RecordLockNotePadID", NoteDBID)
        Else
            '*************************************
            'Update Note Data
            '*************************************
            NoteRecordID = DBID.Text
            xNoteAgent = Session("LoginID")
            ' The update is limited to that NotepadID and to notes whose agent is Global or the
            ' current login. CLng(Val()) keeps only a leading number, so a DBID of "42abc" gives
            ' 42 and non-numeric text gives 0.
            xQuery = "NotepadID = " & CLng(Val(DBID.Text)) & " AND (Agent = 'Global' OR Agent = '" & Replace(Session("LoginID"), "'", "''") & "')"
            bizObject = CreateObject("EasyAccess.biz")
            UpdateResult = bizObject.EAUpdate(NoteRecordID, "Notepad", xQuery, xNoteAgent, NoteData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        bizObject = Nothing
        BindData()
        SaveNotepad.Text = "Modify Note"
        DeleteNote.Text = "Delete Note"
        DeleteNote.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
        ' The redirect ends this request; what the user sees next is built by Page_Load from
        ' RecordLockNotePadID and the session search state.
        Response.Redirect("Notepad.aspx")
L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    ''' <summary>
    ''' Clear_Info empties the form and drops the locked note. Removing the highlight index and
    ''' redirecting gives a fresh first load with no row selected.
    ''' </summary>
    Private Sub ClearNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearNote.Click
        Clear_Info()
        Session.Remove("HighlightedNotePadID")
        Response.Redirect("NotePad.aspx")
    End Sub
    ''' <summary>
    ''' First step of the two-step delete. Once the permission check passes and a note is loaded, it
    ''' only arms Yes and No and disables itself with an "Are you sure?" caption.
    ''' </summary>
    Private Sub DeleteNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNote.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        ' The permission is requested as "Delete" on the "Asset" module, with the login ID's
        ' apostrophes doubled.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") <> True Then
            Response.Write("<script language=""vbscript"">MsgBox(""You do not have permission to delete a Note."")</script>")
            Exit Sub
        End If
        If DBID.Text = "" Then
            Response.Write("<script language=""vbscript"">alert(""Please select a Note to delete."")</script>")
            Exit Sub
        End If
        Yes.Enabled = True
        No.Enabled = True
        DeleteNote.Text = "Are you sure?"
        DeleteNote.Enabled = False

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    ''' <summary>
    ''' Returns the business object's Boolean answer to whether the agent holds PermissionType on
    ''' EAModule. For LDAP logins the AgentID is replaced, so every LDAP agent is checked under the
    ''' name "LDAP-Agent" and every LDAP contact under "LDAP-Contact".
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo L0
        '*************************
        'Check the agent's
        'permissions to see
        'if he's allowed to
        'delete the incident
        '*************************
        Dim Result As Boolean
        Dim bizObject As Object

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = Result
        bizObject = Nothing

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Function
    ''' <summary>
    ''' Passes a module and a criteria string, with the session identity, to the business object's
    ''' CheckCriteria and returns its Boolean answer.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo L0
        '*************************
        'Check the agent's
        'Criteria to determine
        'if he's allowed to
        'close the incident
        '*************************
        Dim Result As Boolean
        Dim bizObject As Object

        bizObject = CreateObject("EasyAccess.biz")
        Result = bizObject.CheckCriteria(EAModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckCriteria = Result
        bizObject = Nothing

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Function
    ''' <summary>
    ''' Cancels a pending delete: it disarms Yes and No and restores the Delete button's caption and
    ''' state.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        Yes.Enabled = False
        No.Enabled = False
        DeleteNote.Text = "Delete Note"
        DeleteNote.Enabled = True

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub

    ''' <summary>
    ''' Saved form fields are removed before the session is abandoned and the user is sent to
    ''' Login.aspx.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        ClearDirtyData()
        Session.Abandon()
        Response.Redirect("Login.aspx")

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    ''' <summary>
    ''' Decides whether the login ID is still signed in. The Agents table is checked first, and
    ''' LDAPLogin only when no agent row matches. "Logged Out" gives False in both tables, and no
    ''' row in either gives False. A Null status gives False for an agent row but True for an LDAP
    ''' row.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo L0
        ' Apostrophes in the login ID are doubled once here, and the result is used in both
        ' lookups.
        Dim xSafety As String = Replace(Session("LoginID"), "'", "''")
        Dim bizObject As Object
        Dim Recordset1 As ADODB.Recordset
        bizObject = CreateObject("EasyAccess.biz")
        'first check if user is an Agent
        Recordset1 = bizObject.EAGet("Agents", "Status", "AgentID ='" & xSafety & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Recordset1.EOF Then
            StillLoggedIn = False
            Recordset1.Close()
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            'Check if user is a contact in LDAPLogin table
            Recordset1 = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & xSafety & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(Recordset1.Fields("Status").Value) AndAlso Recordset1.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            Recordset1.MoveFirst()
            If IsDBNull(Recordset1.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf Recordset1.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        Recordset1.Close()
        bizObject = Nothing

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Function

    ''' <summary>
    ''' Like the other navigation handlers, this saves the form into session before leaving, so
    ''' RestoreDirtyData can refill the form when the user returns.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to "True" and Priority1Redirect to "False" before opening
    ''' Search.aspx; LinkButton1_Click sets the same pair the other way round.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub

    ''' <summary>
    ''' Flags StartNewIncident as "True" in session before opening Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        SaveDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    ''' <summary>
    ''' The target page is taken from the ConsolePage session value.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Agents.aspx")
    End Sub
    ''' <summary>
    ''' Copies the form into NotePad_ session keys for RestoreDirtyData. Blank text fields are
    ''' skipped, so any value saved earlier for that field stays: clearing the description and then
    ''' leaving keeps the older description. The Enabled choice is always written.
    ''' </summary>
    Private Sub SaveDirtyData()
        '********Save space for one another page (files)*************************
        If Trim(NoteDate.Text).Length <> 0 Then
            Session.Remove("NotePad_NoteDate")
            Session.Add("NotePad_NoteDate", NoteDate.Text)
        End If
        If Trim(Description.Text).Length <> 0 Then
            Session.Remove("NotePad_Description")
            Session.Add("NotePad_Description", Description.Text)
        End If
        ' Both the text and the value of the chosen agent are kept, because RestoreDirtyData
        ' restores them only as a pair.
        If Trim(NoteAgent.SelectedItem.Text).Length <> 0 Then
            Session.Remove("NotePad_NoteAgent_Text")
            Session.Add("NotePad_NoteAgent_Text", NoteAgent.SelectedItem.Text)
            Session.Remove("NotePad_NoteAgent_Value")
            Session.Add("NotePad_NoteAgent_Value", NoteAgent.SelectedItem.Value)
        End If
        If Trim(NoteValue.Text).Length <> 0 Then
            Session.Remove("NotePad_NoteValue")
            Session.Add("NotePad_NoteValue", NoteValue.Text)
        End If
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("NotePad_DBID")
            Session.Add("NotePad_DBID", DBID.Text)
        End If
        ' The stored "0" or "1" is the item index that RestoreDirtyData selects.
        If Enabled.Items(0).Selected = True Then
            Session.Remove("NotePad_Enabled")
            Session.Add("NotePad_Enabled", "0")
        Else
            Session.Remove("NotePad_Enabled")
            Session.Add("NotePad_Enabled", "1")
        End If

    End Sub
    ''' <summary>
    ''' Writes saved NotePad_ values back into the form. Page_Load calls it only on a first load,
    ''' before any locked note is read.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If IsNothing(Session("NotePad_DBID")) = False Then
            DBID.Text = Session("NotePad_DBID")
        End If
        If IsNothing(Session("NotePad_NoteDate")) = False Then
            NoteDate.Text = Session("NotePad_NoteDate")
        End If
        If IsNothing(Session("NotePad_Description")) = False Then
            Description.Text = Session("NotePad_Description")
        End If
        ' The saved agent overwrites the text and value of the list's first item instead of
        ' selecting a matching item, so after a restore the first entry shows the saved agent.
        If IsNothing(Session("NotePad_NoteAgent_Text")) = False And IsNothing(Session("NotePad_NoteAgent_Value")) = False Then
            NoteAgent.Items(0).Text = Session("NotePad_NoteAgent_Text")
            NoteAgent.Items(0).Value = Session("NotePad_NoteAgent_Value")
        End If
        If IsNothing(Session("NotePad_NoteValue")) = False Then
            NoteValue.Text = Session("NotePad_NoteValue")
        End If
        If IsNothing(Session("NotePad_Enabled")) = False Then
            ' The string "0" or "1" is used as the item index, picking the enabled or the disabled
            ' choice.
            Enabled.Items(Session("NotePad_Enabled")).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Removes every key SaveDirtyData writes; it is called on logout and from Clear_Info.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("NotePad_NoteDate")
        Session.Remove("NotePad_Description")
        Session.Remove("NotePad_NoteAgent_Text")
        Session.Remove("NotePad_NoteAgent_Value")
        Session.Remove("NotePad_NoteValue")
        Session.Remove("NotePad_DBID")
        Session.Remove("NotePad_Enabled")

    End Sub
    ''' <summary>
    ''' Handles the grid's ID button. It keeps the row's data key as the note to load and the row's
    ''' index within the page as the row to highlight. It then redirects so Page_Load fills the form
    ''' and colours the row.
    ''' </summary>
    Sub DataGrid1_Click(ByVal Sender As Object, ByVal E As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo L0
        Dim NotePadID As String
        If E.CommandName = "NotePadID_Click" Then
            NotePadID = DataGrid1.DataKeys(E.Item.ItemIndex)
            Session.Remove("HighlightedNotePadID")
            Session.Add("HighlightedNotePadID", E.Item.ItemIndex)
            Session.Remove("RecordLockNotePadID")
            Session.Add("RecordLockNotePadID", NotePadID)
            Response.Redirect("NotePad.aspx")
        End If
L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    ''' <summary>
    ''' Second step of the delete. The removal is limited to the note in DBID and to Global or the
    ''' user's own notes, as in the update. Afterwards the form is reset, paging returns to the
    ''' first page and the grid is rebound in the same request.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        Dim DeleteMessage, xDelQuery As String
        Dim bizObject As Object
        Dim NotePadRecords As ADODB.Recordset
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        NotePadRecords = New ADODB.Recordset

        '----Delete the selected Note record
        xDelQuery = "NotepadID = " & CLng(Val(DBID.Text)) & " AND (Agent = 'Global' OR Agent = '" & Replace(Session("LoginID"), "'", "''") & "')"
        bizObject = CreateObject("EasyAccess.biz")
        DeleteMessage = bizObject.EADelete("NotePad", xDelQuery, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Clear_Info also removes RecordLockNotePadID and the saved form fields, so the deleted
        ' note is not loaded again.
        Clear_Info()
        SaveNotepad.Text = "Save Note"
        Session.Remove("HighlightedNotepadID")
        Session.Remove("NotepadPageIndex")
        Session.Add("NotepadPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        DeleteNote.Text = "Delete Note"
        DeleteNote.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        BindData()

L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub
    ''' <summary>
    ''' Resets every form field and button to the new-note state and drops the locked note and the
    ''' saved fields. The agent list is cleared first, so the count check always passes and the two
    ''' default entries are added again.
    ''' </summary>
    Private Sub Clear_Info()
        DBID.Text = ""
        NoteDate.Text = ""
        Description.Text = ""
        NoteAgent.Items.Clear()
        If NoteAgent.Items.Count < 1 Then
            NoteAgent.Items.Clear()
            NoteAgent.Items.Add("Global")
            NoteAgent.Items.Add(Session("LoginID"))
        End If
        NoteValue.Text = ""
        Enabled.Items(0).Selected = True
        Session.Remove("RecordLockNotePadID")
        SaveNotepad.Text = "Save Note"
        DeleteNote.Text = "Delete Note"
        DeleteNote.Enabled = False
        No.Enabled = False
        Yes.Enabled = False
        ClearDirtyData()
    End Sub

    ''' <summary>
    ''' Builds a where-clause from the filled fields, joined by " And ", stores it as the session
    ''' search criteria and rebinds. Date and agent must match exactly; description and value match
    ''' anywhere through LIKE '%...%'. For example, description "print" with agent Global gives
    ''' NoteDescription LIKE '%print%' And Agent = 'Global'.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        If Session("Tracing") = "False" Then On Error GoTo L0
        Dim Criteria, Seperator As String
        Criteria = ""
        Seperator = " And "
        ' The date test comes first, so Criteria is always empty here and only the first branch
        ' can run.
        If Trim(NoteDate.Text).Length <> 0 And IsDate(NoteDate.Text) = True Then
            If Criteria = "" Then
                Criteria = "NotepadDate = '" & Replace(Trim(NoteDate.Text), "'", "''") & "'"
            Else
                Criteria = Criteria + "NotepadDate = '" & Replace(Trim(NoteDate.Text), "'", "''") & "'"
            End If
        End If
        If Trim(Description.Text).Length <> 0 Then
            If Criteria = "" Then
                Criteria = "NoteDescription LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria + Seperator + "NoteDescription LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If
        ' The agent filter is added whenever the selected item's text is not blank.
        If Trim(NoteAgent.SelectedItem.Text).Length <> 0 Then
            If Criteria = "" Then
                Criteria = "Agent = '" & Replace(Trim(NoteAgent.SelectedItem.Text), "'", "''") & "'"
            Else
                Criteria = Criteria + Seperator + "Agent = '" & Replace(Trim(NoteAgent.SelectedItem.Text), "'", "''") & "'"
            End If
        End If

        If Trim(NoteValue.Text).Length <> 0 Then
            If Criteria = "" Then
                Criteria = "NoteValue LIKE '%" & Replace(Trim(NoteValue.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria + Seperator + "NoteValue LIKE '%" & Replace(Trim(NoteValue.Text), "'", "''") & "%'"
            End If
        End If
        ' With no filters, the clause 1=1 matches every note and replaces the default
        ' Global-or-own filter.
        If Criteria = "" Then
            Criteria = "1=1"
        End If
        Session.Remove("NotepadSearchCriteria")
        Session.Add("NotepadSearchCriteria", Criteria)
        BindData()
L0:
        If Err.Number <> 0 And Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            Response.Redirect("Exceptions.aspx?Code=" & Server.UrlEncode(Err.Number) & "&Source=" & Server.UrlEncode(Err.Source) & "&Msg=" & Server.UrlEncode(Err.Description) & "&Page=Notepad")
        End If

    End Sub


    Private Sub InitializeComponent()

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
