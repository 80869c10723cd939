Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Data.OleDb


''' <summary>
''' Web page for posting, editing and deleting whiteboard messages. The grid's page, the highlighted
''' row and the selected record ID are kept in session entries, so they survive postbacks and
''' redirects; the Status drop-down's items persist through view state. All data access goes through
''' a business COM object created with CreateObject on each use.
''' </summary>
Public Class Whiteboard
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents AddMessage As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The selected text is saved as the message's Status column. After the fixed status list come
    ''' agent or contact IDs, and BindData shows a message to a user whose login ID equals its
    ''' Status, so choosing an ID here addresses the message to that user.
    ''' </summary>
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AddMessageLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveWhiteboard As System.Web.UI.WebControls.Button
    Protected WithEvents RefreshWhiteBoard As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteWhiteBoard As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents WhiteboardID As System.Web.UI.WebControls.TextBox
    Protected WithEvents WhiteboardIDLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Confirms a pending delete; it is enabled only between a DeleteWhiteBoard click and the
    ''' following Yes or DeleteNo click.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents ClearMessageBoard As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Confirms clearing the user's own messages; it is enabled only after a ClearMessageBoard
    ''' click.
    ''' </summary>
    Protected WithEvents ClearYes As System.Web.UI.WebControls.Button
    Protected WithEvents ClearNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAgents As System.Web.UI.WebControls.Button
    Protected WithEvents ShowContacts As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds client-side VBScript that raises a MsgBox in the browser; it is emptied on every load
    ''' so a message shows only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Literal1 As System.Web.UI.WebControls.Literal
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Load runs before every button or grid event handler on a postback. It therefore binds
    ''' the grid with the stored page and highlight first, and the handlers that change those
    ''' settings call BindData again afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Session("Tracing") = "False" Then
            ' With tracing off, any runtime error jumps to L0 and ends the handler without a
            ' message. With tracing on, the error propagates.
            On Error GoTo L0
        End If

        'Set the Session's LCID each time the page loads to be sure that formatting is done correctly
        If Not (IsNothing(Session("LCID"))) Then
            If Session("LCID") <> 0 Then
                ' Setting Session.LCID sets the culture used for the request, so dates and numbers
                ' format for the user's locale. A stored value of zero leaves the default in
                ' place.
                Session.LCID = Session("LCID")
            End If
        End If


        'Verify the user is logged in 
        If Session("LoggedIn") Is Nothing Then
            'If not, redirect them to the login page with a message on what to do
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'LOAD TOOLTIPS ON FIRST PAGE LOAD ONLY
        If Not Page.IsPostBack Then
            ' Tooltips live in view state after the first render, so they are set only on the
            ' initial GET.
            LoadTooltip()
        End If

        ErrorMessage.Text = ""

        Dim obj As Object
        Dim rs As New Recordset

        'Bind the Status Drop down boxes if on the first page load
        If Status.Items.Count < 1 Then
            ' Item 0 is a single space. SaveWhiteboard_Click and RefreshWhiteBoard_Click rely on
            ' index 0 being this blank entry.
            Status.Items.Add(" ")

            obj = CreateObject("EasyAccess.biz")
            ' The status recordset is read row by row into the list. An empty recordset adds
            ' nothing, so the " " separators below follow the blank item directly.
            rs = obj.getStatusList("Whiteboard", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While Not rs.EOF
                    Status.Items.Add(rs.Fields("Status").Value)
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            obj = Nothing

            Status.Items.Add(" ")
            Status.Items.Add("-- Agents --")
            Status.Items.Add(" ")
            'Bind the Agent Drop down boxes if on the first page load
            obj = CreateObject("EasyAccess.biz")
            rs = obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                ' The agent IDs are sorted before MoveFirst so the list starts at the lowest
                ' sorted ID.
                rs.Sort = "AgentID Asc"
                rs.MoveFirst()
                Do While Not rs.EOF
                    Status.Items.Add(rs.Fields("AgentID").Value)
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            obj = Nothing
        End If

        'IF working in a multi-language Environment, translate controls to end user's designated language
        If Session("Language") <> "English" Then
            Translate()
        End If

        SetLoginView()

        ' InStr matches any login type containing "Contact", such as "Contact" and "LDAP-Contact".
        ' Both list-switching buttons are shown only to those users.
        If InStr(CStr(Session("LoginType")), "Contact") > 0 Then
            ShowContacts.Visible = True
            ShowAgents.Visible = True
        End If


        ' Single quotes are doubled so the ID can sit inside a SQL string literal.
        ' CheckPermissions further replaces LDAP IDs with shared ones.
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Whiteboard") = True Then
            If Not IsNothing(Session("WhiteboardPageIndex")) Then
                ' Restores the page the user last viewed before binding. Without it, every
                ' postback would show page 1.
                DataGrid1.CurrentPageIndex = CInt(Session("WhiteboardPageIndex"))
            End If
            BindData()
            If Not IsNothing(Session("HighlightedWhiteBoardID")) Then
                ' HighlightedWhiteBoardID holds the row's position on the current page
                ' (e.Item.ItemIndex), not a record ID. It is therefore removed whenever the page
                ' index changes.
                DataGrid1.SelectedIndex = CInt(Session("HighlightedWhiteBoardID"))
                DataGrid1.SelectedItem.BackColor = Color.Gray
                DataGrid1.SelectedItem.ForeColor = Color.White
                SaveWhiteboard.Text = Application(Session("Language") & " Modify Whiteboard Entry")
            End If
        Else
            ' Text comes from the Application dictionary under the key language plus phrase; for
            ' example, Language "French" looks up "French You do not have permission to view
            ' Whiteboard Messages". The same lookup pattern is used for every caption on this
            ' page.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view Whiteboard Messages") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

        ' RecordLockWhiteboardID is set by DataGrid1_Click, which then redirects here. The
        ' redirect produces a fresh GET, so this block loads the chosen record into the edit
        ' fields exactly once per selection.
        If Page.IsPostBack = False And Not IsNothing(Session("RecordLockWhiteboardID")) Then
            'Check record locking if necessary!! - the application variable RecordLocking
            obj = CreateObject("EasyAccess.biz")
            ' Fetches the single row with that WhiteboardID. The session value is appended as is,
            ' since it came from the grid's data key.
            rs = obj.EAGet("Whiteboard", "*", "WhiteboardID = " & Session("RecordLockWhiteboardID"), 1, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                If IsDBNull(rs.Fields("Message").Value) = False Then
                    AddMessage.Text = rs.Fields("Message").Value
                End If

                If IsDBNull(rs.Fields("Status").Value) = False Then
                    ' Index 0 is set first so that a null lookup below cannot leave a previous
                    ' selection in place.
                    Status.SelectedIndex = 0 ' Blank by default
                    ' A stored status may be an agent or contact ID that is not in the current
                    ' list (for example, one added by ShowContacts_Click). It is appended so it
                    ' can be selected.
                    If Status.Items.FindByText(CStr(rs.Fields("Status").Value)) Is Nothing Then
                        Status.Items.Add(CStr(rs.Fields("Status").Value))
                    End If
                    Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByText(CStr(rs.Fields("Status").Value)))
                End If

                If IsDBNull(rs.Fields("WhiteboardID").Value) = False Then
                    WhiteboardID.Text = rs.Fields("WhiteboardID").Value
                End If
            End If
            rs.Close()
            obj = Nothing
        End If

L0:
    End Sub

    ''' <summary>
    ''' Each caption is looked up with the key language plus English phrase. Controls not listed
    ''' here keep their markup text.
    ''' </summary>
    Private Sub Translate()

        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
        WhiteboardIDLabel.Text = Application(Session("Language") & " Whiteboard ID")
        Label1.Text = Application(Session("Language") & " Select Status / Agent / Contact")
        ShowAgents.Text = Application(Session("Language") & " Show Agents")
        ShowContacts.Text = Application(Session("Language") & " Show Contacts")
        SaveWhiteboard.Text = Application(Session("Language") & " Save Message to WhiteBoard")
        RefreshWhiteBoard.Text = Application(Session("Language") & " Refresh White Board")
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")
        DeleteNo.Text = Application(Session("Language") & " No")
        Yes.Text = Application(Session("Language") & " Yes")
        ClearMessageBoard.Text = Application(Session("Language") & " Clear My Message Board")
        ClearYes.Text = Application(Session("Language") & " Yes")
        ClearNo.Text = Application(Session("Language") & " No")
        Logout.Text = Application(Session("Language") & " Logout")
        Label2.Text = Application(Session("Language") & " Whiteboard")
        AddMessageLabel.Text = Application(Session("Language") & " Add Message")

    End Sub

    ''' <summary>
    ''' Only English tooltips are defined. Other languages get no tooltips.
    ''' </summary>
    Private Sub LoadTooltip()

        If Session("Language") = "English" Then
            AddMessage.ToolTip = "Click here to add a new Message "
            Status.ToolTip = "Please select the Status of the Message"
            AddMessageLabel.ToolTip = "Click here to add a new Message"
            SaveWhiteboard.ToolTip = "Click here to save a new Message"
            RefreshWhiteBoard.ToolTip = "Click here to Refresh the list of Messages"
            DeleteWhiteBoard.ToolTip = "Click here to Delete the current Whiteboard message"
            Label1.ToolTip = "Please "
            WhiteboardID.ToolTip = "Unique database indentifier "
            WhiteboardIDLabel.ToolTip = "Unique database identifier "
        End If

    End Sub

    ''' <summary>
    ''' Clears the edit fields, both confirmation states and the three selection session entries.
    ''' This makes the next load start with no highlight and no record to reload. BindData then
    ''' rebinds, because Page_Load has already bound with the old selection.
    ''' </summary>
    Private Sub RefreshWhiteBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshWhiteBoard.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'Verify the user is logged in 
        If Session("LoggedIn") Is Nothing Then
            'If not, redirect them to the login page with a message on what to do
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        AddMessage.Text = ""
        Status.SelectedIndex = 0 ' blank by default
        WhiteboardID.Text = ""
        DeleteNo.Enabled = False
        Yes.Enabled = False
        DeleteWhiteBoard.Enabled = False
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")
        ClearMessageBoard.Enabled = False
        ClearMessageBoard.Text = Application(Session("Language") & " Clear My Message Board")
        ClearNo.Enabled = False
        ClearYes.Enabled = False
        ' Session keys are matched without regard to case, so WhiteBoardID and WhiteboardID name
        ' the same entry.
        Session.Remove("WhiteBoardID")
        Session.Remove("RecordLockWhiteboardID")
        Session.Remove("HighlightedWhiteBoardID")
        SaveWhiteboard.Text = Application(Session("Language") & " Save Message to Whiteboard")  'Go back to "Save"

        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Whiteboard") = True Then
            BindData()
        End If

L0:
    End Sub

    'Saves/Updates the current message on the WhiteBoard
    Private Sub SaveWhiteboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveWhiteboard.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'Verify the user is logged in 
        If Session("LoggedIn") Is Nothing Then
            'If not, redirect them to the login page with a message on what to do
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Verify the user has permission to create a new message
        If WhiteboardID.Text = "" AndAlso CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Create", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to create Whiteboard Messages") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AddMessage.Text) = "" Or IsNothing(AddMessage) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Message to be posted to the Whiteboard.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each filled slot is a complete "Column = 'value'" fragment with embedded quotes doubled.
        ' Slots 0 to 3 are set and the rest stay Nothing.
        Dim ColumnValues(255) As Object 'holds the value pairs - initialize to max -- everything else can just be ignored
        Dim rs As New Recordset
        Dim agentid As String
        Dim NotifyAgentID As String
        Dim Criteria1 As String
        Dim EAID As Long
        Dim obj As Object
        Dim NewWhiteboardID As Long
        Dim NotifyEAID As Object
        Dim CurrentDateandTime As String
        Dim NotificationRequired As Boolean

        'PREPARE AGENTID TO BE UPDATED
        If Status.SelectedItem.Text = " " Then 'If nothing, default to current status
            ' A blank choice becomes the first item after the leading blank, normally the first
            ' status from the list. If the status list was empty, index 1 is the " " separator,
            ' and the Else branch below then stores an empty status.
            Status.SelectedIndex = 1
        End If

        If Not (AddMessage.Text = "") Then
            ColumnValues(0) = "Message = '" & Replace(AddMessage.Text, "'", "''") & "'"
        Else
            ColumnValues(0) = "Message = ''"
        End If
        If Not (Status.SelectedItem.Text = " ") Then
            ColumnValues(1) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Else
            ColumnValues(1) = "Status = ''"
        End If
        Dim dtNow As Date = Now()
        ' The parts are not zero-padded. A time of month 3, day 4, 14:05:07 yields "-3-4 14:5:7"
        ' after the year.
        CurrentDateandTime = Year(dtNow) & "-" & Month(dtNow) & "-" & DateAndTime.Day(dtNow) & " " & DateAndTime.Hour(dtNow) & ":" & Minute(dtNow) & ":" & DateAndTime.Second(dtNow)
        ColumnValues(2) = "PostingDate = '" & CurrentDateandTime & "'"

        ColumnValues(3) = "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"

        If WhiteboardID.Text = "" Or IsNothing(WhiteboardID.Text) Then
            'NEW SAVE
            obj = CreateObject("EasyAccess.biz")
            ' New rows are inserted with the four assignments. The returned value is used as the
            ' new record's ID for the notification check.
            NewWhiteboardID = obj.EASave("WhiteBoard", "WhiteBoardID", ColumnValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
        Else
            'UPDATE
            If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Modify", "Whiteboard") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to modify Whiteboard Messages") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' CLng raises an error on non-numeric text. With tracing off, that ends the handler at
            ' L0 without saving.
            EAID = CLng(WhiteboardID.Text)
            Criteria1 = "WhiteBoardID = " & CStr(EAID)
            agentid = Replace(CStr(Session("LoginID")), "'", "''")
            obj = CreateObject("EasyAccess.biz")
            NewWhiteboardID = obj.EAUpdate(EAID, "WhiteBoard", Criteria1, agentid, ColumnValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            ' For an update, the ID passed to the notification check is always the edited record's
            ' own ID, whatever EAUpdate returned.
            NewWhiteboardID = CLng(WhiteboardID.Text)

        End If

        NotifyEAID = NewWhiteboardID
        NotifyAgentID = CStr(Session("LoginID"))

        obj = CreateObject("BizClass.NET")
        ' The check receives the saved record's ID and the poster's login ID. The fields are then
        ' reset so the form returns to "new message" mode.
        NotificationRequired = obj.CheckNotificationCriteria(NotifyEAID, NotifyAgentID, "WhiteBoard", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        AddMessage.Text = ""
        Status.SelectedIndex = 0 ' blank by default
        WhiteboardID.Text = ""
        SaveWhiteboard.Text = Application(Session("Language") & " Save Message to Whiteboard")  'Go back to "Save"
        DeleteNo.Enabled = False
        Yes.Enabled = False
        DeleteWhiteBoard.Enabled = False
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")

        ' The grid is rebound only for users with Read permission, matching Page_Load. Without it
        ' the grid keeps the content bound earlier in the request.
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Whiteboard") = True Then
            BindData()
        End If

L0:
    End Sub

    'Delete Current Message
    Private Sub DeleteWhiteBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteWhiteBoard.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'Verify the user is logged in 
        If Session("LoggedIn") Is Nothing Then
            'If not, redirect them to the login page with a message on what to do
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Verify the user has permission to Delete
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Whiteboard Message.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub 'Do nothing if permission is not enabled to delete a message
        Else

            'Make sure a Whiteboard Message is selected from the list
            If IsNothing(Session("WhiteboardID")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Message to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            Yes.Enabled = True
            DeleteNo.Enabled = True
            DeleteWhiteBoard.Text = Application(Session("Language") & " Are you sure?")
            DeleteWhiteBoard.Enabled = False

            ' The clear-board confirmation is reset so that only one confirmation is pending at a
            ' time.
            ClearMessageBoard.Enabled = True '(they can clear board instead of a message)
            ClearMessageBoard.Text = Application(Session("Language") & " Clear My Message Board")
            ClearNo.Enabled = False
            ClearYes.Enabled = False

            ' The highlight and Modify caption are applied again because this handler rewrites
            ' SaveWhiteboard's caption.
            If Not IsNothing(Session("HighlightedWhiteBoardID")) Then
                DataGrid1.SelectedIndex = CInt(Session("HighlightedWhiteBoardID"))
                DataGrid1.SelectedItem.BackColor = Color.Gray
                DataGrid1.SelectedItem.ForeColor = Color.White
                SaveWhiteboard.Text = Application(Session("Language") & " Modify Whiteboard Entry")
            Else
                SaveWhiteboard.Text = Application(Session("Language") & " Save Message to Whiteboard")  'Go back to "Save"
            End If

        End If

L0:
    End Sub

    ''' <summary>
    ''' Permission and selection are checked again because each click is a separate request, and
    ''' session state may have changed since the "Are you sure?" step.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'Verify the user is logged in 
        If Session("LoggedIn") Is Nothing Then
            'If not, redirect them to the login page with a message on what to do
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Verify the user has permission to Delete
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Whiteboard Message.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Make sure a Whiteboard Message is selected from the list
        If IsNothing(Session("WhiteboardID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Message to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim TempVal As Object
        Dim Criteria As String
        Dim obj As Object
        Dim rs As New Recordset

        ' Deletes by the record ID taken from the grid's data key in DataGrid1_Click.
        Criteria = "WhiteBoardID = " & Session("WhiteBoardID")

        obj = CreateObject("EasyAccess.biz")
        TempVal = obj.EADelete("WhiteBoard", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        AddMessage.Text = ""
        WhiteboardID.Text = ""
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")
        DeleteWhiteBoard.Enabled = True
        Yes.Enabled = False
        DeleteNo.Enabled = False
        ' Paging returns to the first page because the list is now one row shorter, and the old
        ' page index could point past the last page.
        Session.Remove("WhiteboardPageIndex")
        Session.Add("WhiteboardPageIndex", 0)
        Session.Remove("HighlightedWhiteBoardID")

        DataGrid1.CurrentPageIndex = 0
        Session.Remove("WhiteBoardID")
        Session.Remove("HighlightedWhiteBoardID")

        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Whiteboard") = True Then
            BindData()
        End If
        SaveWhiteboard.Text = Application(Session("Language") & " Save Message to Whiteboard")  'Go back to "Save"

L0:
    End Sub

    ''' <summary>
    ''' Resets the delete confirmation the same way DeleteNo_Click does.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Yes.Enabled = False
        DeleteNo.Enabled = False
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")
        DeleteWhiteBoard.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns False when the lookup raises an error with tracing off, because the function value
    ''' is still its default when control jumps to L0.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        'If login is Windows Auth, change the ID to the generic LDAP-Agent ID and lookup their permissions.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim HasPermission As Boolean
        'Create new object
        Dim obj As Object = CreateObject("EasyAccess.biz")
        'Execute method
        HasPermission = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = HasPermission
        'Destroy object
        obj = Nothing

L0:
    End Function

    Public Function SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        If Session("LoginType") = "Contact" Then
        End If

L0:
    End Function

    'Page event (when page changes from DataGrid display)
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        'Update the DataGrid control with the new page index.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("WhiteboardPageIndex")
        Session.Add("WhiteboardPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedWhiteBoardID")

        'Rebind the data.
        BindData()

    End Sub

    ''' <summary>
    ''' Handles the ID button column built in BindData, identified by CommandName
    ''' "WhiteBoardID_Click". It stores the row's key for deletion and record loading, its position
    ''' for highlighting, and the current page.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim selectedID As String

        If e.CommandName = "WhiteBoardID_Click" Then

            selectedID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("WhiteBoardID")
            Session.Add("WhiteBoardID", selectedID)

            'Set the record lock
            Session.Remove("RecordLockWhiteboardID")
            Session.Add("RecordLockWhiteboardID", selectedID)

            Session.Remove("HighlightedWhiteBoardID")
            Session.Add("HighlightedWhiteBoardID", e.Item.ItemIndex)
            Session.Remove("WhiteboardPageIndex")
            Session.Add("WhiteboardPageIndex", DataGrid1.CurrentPageIndex)

            'Verify the user has permission to Modify
            If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Modify", "Whiteboard") = False Then
                ' Without Modify permission the selection is still stored, so later loads
                ' highlight the row and allow deletion, but the edit fields are not filled.
                Exit Sub 'Do nothing if permission is not enabled to modify an existing message
            Else
                'Change from Save to Modify and insert values into boxes
                WhiteboardID.Text = selectedID
                ' Cell indexes follow the column order added in BindData: 0 ID, 1 AgentID, 2
                ' PostingDate, 3 Status, 4 Message.
                AddMessage.Text = e.Item.Cells(4).Text
                Status.SelectedIndex = 0
                Status.SelectedItem.Text = e.Item.Cells(3).Text
                SaveWhiteboard.Text = Application(Session("Language") & " Modify Whiteboard Entry")
                ' Response.Redirect ends the current response. The following GET reloads the
                ' record through RecordLockWhiteboardID in Page_Load, and that fills the fields
                ' the user actually sees.
                Response.Redirect("Whiteboard.aspx")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fetches the messages visible to the user, converts the ADO recordset to a DataTable,
    ''' rebuilds the grid's columns and binds them, then updates the paging and count labels.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim rs As New Recordset
        Dim recordCount As Object
        Dim dv As System.Data.OleDb.OleDbDataAdapter
        Dim ds As System.Data.DataSet
        Dim columnbound As System.Web.UI.WebControls.BoundColumn
        Dim columnbound2 As System.Web.UI.WebControls.BoundColumn
        Dim columnbound3 As System.Web.UI.WebControls.BoundColumn
        Dim columnbound4 As System.Web.UI.WebControls.BoundColumn
        Dim buttonColumn As System.Web.UI.WebControls.ButtonColumn
        Dim obj As Object = CreateObject("EasyAccess.biz")

        'PHASE 1 -- Retrieve a list of EA Whiteboard Messages
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contacts see only messages whose Status is their own login ID or 'Broadcast
            ' Message'. The trailing condition excludes 'Internal'.
            rs = obj.EAGet("WhiteBoard", "*", "(Status = '" & Replace(CStr(Session("LoginID")), "'", "''") & "' or Status = 'Broadcast Message') and Status <> 'Internal'", 9999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' Agents see the five fixed statuses plus messages addressed to their own login ID.
            ' Newest messages come first in both queries.
            rs = obj.EAGet("WhiteBoard", "*", "Status = 'Current' or Status = 'Pending' or Status = 'Obsolete' or Status = 'Broadcast Message' or Status = 'Internal' or Status = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'", 9999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' The total is read before Fill reads the recordset. It feeds the "Of N" count, which
        ' covers all pages, not only the rows on the current page.
        recordCount = rs.RecordCount
        dv = New System.Data.OleDb.OleDbDataAdapter
        ds = New System.Data.DataSet

        ' This OleDbDataAdapter overload accepts an ADO Recordset and copies its rows into a table
        ' named "Results", which becomes Tables(0).
        dv.Fill(ds, CType(rs, Object), "Results")

        ' Columns are cleared first because BindData can run twice in one request (Page_Load, then
        ' an event handler). Without clearing, the columns would be duplicated.
        DataGrid1.Columns.Clear()

        buttonColumn = New ButtonColumn
        With buttonColumn
            .HeaderText = Application(Session("Language") & " ID")
            .DataTextField = "WhiteBoardID" 'DataField
            .CommandName = "WhiteBoardID_Click"
            .ItemStyle.ForeColor = System.Drawing.Color.Blue
            .ItemStyle.Width = Unit.Pixel(8)
            DataGrid1.Columns.Add(buttonColumn)
        End With

        columnbound3 = New BoundColumn
        With columnbound3
            .HeaderText = Application(Session("Language") & " AgentID")
            .DataField = "AgentID"
            .ItemStyle.Width = Unit.Pixel(60)
            DataGrid1.Columns.Add(columnbound3)
        End With

        columnbound = New BoundColumn
        With columnbound
            .HeaderText = Application(Session("Language") & " PostingDate")
            .DataField = "PostingDate"
            ' PostingDate is displayed as a two-digit month, day and year, so the stored time of
            ' day is not shown.
            .DataFormatString = "{0:MM/dd/yy}"
            .ItemStyle.Width = Unit.Pixel(150)
            DataGrid1.Columns.Add(columnbound)
        End With

        columnbound4 = New BoundColumn
        With columnbound4
            .HeaderText = Application(Session("Language") & " Status")
            .DataField = "Status"
            .ItemStyle.Width = Unit.Pixel(50)
            DataGrid1.Columns.Add(columnbound4)
        End With

        columnbound2 = New BoundColumn
        With columnbound2
            .HeaderText = Application(Session("Language") & " Message")
            .DataField = "Message"
            .ItemStyle.Width = Unit.Pixel(450)
            DataGrid1.Columns.Add(columnbound2)
        End With

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        'Hide the pager labels if no records are on the current page
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' The empty-label case depends on a session search string set elsewhere that starts
            ' with "1=2". Any other value shows the "No Search Results" text.
            If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' The count assumes 20 rows per page. On page index 1 showing 7 rows, startNo =
            ' 2*20-19 = 21 and endNo = 21+7-1 = 27, so the label reads "Displaying 21-27 Of" the
            ' total.
            Dim startNo As Integer = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            Dim endNo As Integer = startNo + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & startNo & "-" & endNo & " " & Application(Session("Language") & " Of") & " " & recordCount
            NumFoundLabel.ForeColor = Color.White
        End If

        dv.Dispose()

        obj = Nothing

L0:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        'Search page will populate with Open incidents when landed on with this session variable set to True
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        'Search page will populate with Priority 1 Open incidents when landed on with this session variable set to True
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        ' Clears the open-incident flag so the search page uses the priority flag instead.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        'Incident page will blank out if landed on with this session variable set to True
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Contact login types go to the contact profile page; all other types go to the agent profile
    ''' page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub


    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Abandon discards all session entries, including LoggedIn, so any later request to this
        ' page redirects to login.
        Session.Abandon()
        Response.Redirect("Login.aspx")

L0:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' Sends the user to whatever page path is stored in the ConsolePage session entry.
        Response.Redirect(CStr(Session("ConsolePage")))

    End Sub

    ''' <summary>
    ''' First step of clearing the board. It arms ClearYes/ClearNo and cancels any pending delete
    ''' confirmation, so only one confirmation is active at a time.
    ''' </summary>
    Private Sub ClearMessageBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearMessageBoard.Click

        ClearMessageBoard.Enabled = False
        ClearMessageBoard.Text = Application(Session("Language") & " Are you sure?")
        ClearNo.Enabled = True
        ClearYes.Enabled = True
        DeleteNo.Enabled = False
        Yes.Enabled = False
        DeleteWhiteBoard.Enabled = True
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")

    End Sub

    ''' <summary>
    ''' Cancels the clear. The message list and selection are left unchanged.
    ''' </summary>
    Private Sub ClearNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearNo.Click

        ClearMessageBoard.Enabled = True
        ClearMessageBoard.Text = Application(Session("Language") & " Clear my Message Board")
        ClearNo.Enabled = False
        ClearYes.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes every message whose Status equals the user's login ID, meaning all messages
    ''' addressed to this user, then drops the selection and rebinds the grid.
    ''' </summary>
    Private Sub ClearYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearYes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        Dim TempVal As Object
        Dim Criteria As String
        Dim obj As Object
        Dim rs As New Recordset

        Criteria = "Status = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'" 'This is an agent (and they are not allowed to submit through a broadcast message status -- broadcast messages do not apply to agents (contacts and agents are treated as seperate entities)

        obj = CreateObject("EasyAccess.biz")
        TempVal = obj.EADelete("WhiteBoard", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        Session.Remove("WhiteBoardID")
        Session.Remove("HighlightedWhiteBoardID")
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Whiteboard") = True Then
            BindData()
        End If
L0:
        ' These resets follow the L0 label, so they run both after a successful clear and after an
        ' error jump.
        ClearMessageBoard.Enabled = True
        ClearMessageBoard.Text = "Clear my Message Board"
        ClearNo.Enabled = False
        ClearYes.Enabled = False

    End Sub

    'Always shows list of statuses, but should also show a list of agents (for contacts) or all contacts (for agents)
    Private Sub ShowAgents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAgents.Click

        Dim obj As Object
        Dim rs As New Recordset

        ' Rebuilds the list from scratch with the blank first item. View state then keeps this
        ' content on later postbacks, because Page_Load refills the list only when it is empty.
        Status.Items.Clear()
        Status.Items.Add(" ")

        obj = CreateObject("EasyAccess.biz")
        rs = obj.getStatusList("Whiteboard", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF = False Then

            Do While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop

        Else
            rs.Close()
            obj = Nothing
            ' With no statuses, the list keeps only the blank entry and no agents are added.
            Exit Sub
        End If
        rs.Close()

        obj = CreateObject("EasyAccess.biz")
        rs = obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF = False Then
            rs.MoveFirst()
            Do While Not rs.EOF
                ' Unlike Page_Load, this version adds the agents unsorted and without a separator
                ' heading.
                Status.Items.Add(rs.Fields("AgentID").Value)
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        obj = Nothing

    End Sub

    'Always shows list of statuses, but should also show a list of contacts (for contacts) or all contacts (for agents)
    Private Sub ShowContacts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowContacts.Click

        Dim obj As Object
        Dim rs As New Recordset

        Status.Items.Clear()
        Status.Items.Add(" ")

        obj = CreateObject("EasyAccess.biz")
        rs = obj.getStatusList("Whiteboard", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF = False Then
            Do While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            Loop
        Else
            rs.Close()
            obj = Nothing
            Exit Sub
        End If

        'end first call
        Status.Items.Add("")
        Status.Items.Add("--- Contacts ---")
        Status.Items.Add("")

        obj = CreateObject("EasyAccess.biz")
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            ' Agents see every contact ID. Other login types see only contacts whose CompanyName
            ' matches that of their own contact record.
            rs = obj.EAGet("Contact", "ContactID", "1=1", 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            rs = obj.EAGet("Contact", "ContactID", "CompanyName in (Select CompanyName from Contact where ContactID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "')", 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        If rs.EOF = False Then
            rs.MoveFirst()
            Do While Not rs.EOF
                Status.Items.Add(rs.Fields("ContactID").Value)
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        obj = Nothing

    End Sub

    ''' <summary>
    ''' Cancels the pending delete and re-enables the first-step delete button. The selected message
    ''' stays in session.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        DeleteNo.Enabled = False
        Yes.Enabled = False
        DeleteWhiteBoard.Enabled = True
        DeleteWhiteBoard.Text = Application(Session("Language") & " Delete Message")

    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub
End Class
