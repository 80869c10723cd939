' A console page that shows a scrolling whiteboard banner and a grid of project records, and links
' to the other consoles. Page_Load redirects Contact logins, builds the banner from WhiteBoard
' rows, and sends the user to Login.aspx when StillLoggedIn finds them logged out. It then rebinds
' the grid if a search criterion is already saved in session. The criterion buttons store one of
' three values in ProjectConsoleSearchCriteria and call BindData, which queries Project or
' ProjectItem and rebuilds the grid columns. Paging, the chosen criterion and the selected row are
' all kept in session, so the grid state survives postbacks and redirects.
Option Strict Off
Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Web.Mail

Public Class RequisitionAdministratorConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    Protected WithEvents Logout As System.Web.UI.WebControls.Button

    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents QuickTicket As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ManagementConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Linkbutton6 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Project As System.Web.UI.WebControls.Button

        Protected WithEvents Panel21 As System.Web.UI.WebControls.Panel
        Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
        Protected WithEvents Imagebutton1 As System.Web.UI.WebControls.ImageButton
        Protected WithEvents Imagebutton3 As System.Web.UI.WebControls.ImageButton
        Protected WithEvents Imagebutton4 As System.Web.UI.WebControls.ImageButton
        Protected WithEvents Button1 As System.Web.UI.WebControls.Button
        Protected WithEvents Button2 As System.Web.UI.WebControls.Button
        Protected WithEvents Button3 As System.Web.UI.WebControls.Button
        Protected WithEvents Imagebutton5 As System.Web.UI.WebControls.ImageButton
        Protected WithEvents Button4 As System.Web.UI.WebControls.Button
        ''' <summary>
        ''' The grid's columns are rebuilt on every BindData call, and its page index is kept in
        ''' session under ProjectConsoleDatagridPage.
        ''' </summary>
        Protected WithEvents Datagrid4 As System.Web.UI.WebControls.DataGrid
        Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
        Protected WithEvents NumLabel As System.Web.UI.WebControls.Label
        Protected WithEvents Linkbutton3 As System.Web.UI.WebControls.LinkButton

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
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Contact and LDAP-Contact logins go to their own console page, and Redirect ends this
        ' request here.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' A non-zero LCID saved in session is applied to Session.LCID, so dates and numbers format
        ' for that locale; 0 or a missing value leaves the default.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Seeds CurrentGroupNumber with 0 only when the key is absent, so an existing value is
        ' kept.
        If IsNothing(Session("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If

        Dim message As String
        Dim rs As ADODB.Recordset
        Dim wb As Object
        Dim sql As String
        ' Builds the last login time as year-month-day hour:minute, with no zero padding and no
        ' seconds, to use as the lower bound on PostingDate.
        sql = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & DateAndTime.Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & DateAndTime.Minute(Session("LastLoginTime"))
        wb = CreateObject("EasyAccess.biz")
        ' Fetches every broadcast message, plus messages whose Status equals this user's login ID
        ' and were posted after the last login, newest first; quotes in the login ID are doubled.
        rs = wb.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & sql & "')", , 999, , "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
        Else
            ' With no rows, the banner text becomes a single space, so an empty marquee is
            ' written.
            message = " "
        End If
        While Not rs.EOF
            ' message starts as Nothing, and Len of Nothing is 0, so the first row is taken
            ' without a separator; for example, rows "A" and "B" give "A...............B".
            If Len(message) < 1 Then
                message = Server.HtmlEncode(CStr(rs.Fields("Message").Value & ""))
            Else
                message = message & "..............." & Server.HtmlEncode(CStr(rs.Fields("Message").Value & ""))
            End If
            rs.MoveNext()
        End While
        rs.Close()
        wb = Nothing

        Dim mymessage As String

        ' The marquee stops scrolling under the mouse (scrollAmount 0) and resumes at 4 when the
        ' mouse leaves.
        mymessage = "<html>" & _
        "<MARQUEE onMouseover=""this.scrollAmount=0"" " & _
        "onMouseout=""this.scrollAmount=4"" " & _
        "style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 302px;  LEFT: 40px; WIDTH: 720px; " & _
        "COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; " & _
        "HEIGHT: 10px"" scrollAmount=""1"" scrollDelay=""150"" " & _
        "direction=""left"" behavior=""scroll"" " & _
        "loop=""1"" height=""10""><b>" & _
        message & "</b></MARQUEE></html>"
        ' Written straight to the response during Load, so it comes ahead of the page's rendered
        ' markup, and it is sent before the login checks below.
        Response.Write(mymessage)

        ' A missing LoggedIn flag means the session expired; otherwise StillLoggedIn checks the
        ' stored status in the database.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True", True)
        End If
        If StillLoggedIn() Then
        Else
            'Dont let them in
            Response.Redirect("Login.aspx", True)
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        Label1.Text = "Requisition Management Administrator Console"

        'Binding Data to grid
        If Not IsNothing(Session("ProjectConsoleSearchCriteria")) Then
            ' Binds only when a criterion was chosen earlier. On a criterion-button postback, this
            ' first binds the old criterion, and the click handler then binds again.
            BindData()
        End If

        Exit Sub

PageError:
        ' Redirect with endResponse True raises ThreadAbortException, which lands here under On
        ' Error. Skipping it keeps a normal redirect from starting a second one; other errors
        ' re-check the login and otherwise end silently.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' The session is abandoned before the redirect, so every session key used by this page is
        ' gone on the next request.
        Session.Abandon()
        Response.Redirect("Login.aspx", True)
        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Returns True when the login ID has an Agents row whose Status is neither null nor "Logged
    ''' Out". If there is no Agents row, it falls back to LDAPLogin.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim MyUserID As String
        MyUserID = Replace(Session("LoginID"), "'", "''")

        Dim rs As ADODB.Recordset

        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' Looks up the Agents Status for this login ID, with single quotes doubled for the filter
        ' text.
        rs = bizObject.EAGet("Agents", "Status", "AgentID ='" & MyUserID & "'", 1, , , "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            StillLoggedIn = False
            rs.Close()
            bizObject = Nothing

            ' In the LDAPLogin fallback, a missing row means logged out, but a null Status counts
            ' as logged in; in the Agents branch, a null Status counts as logged out.
            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & MyUserID & "'", 1, , , "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If


        ' Closes whichever recordset was opened last, from Agents or from LDAPLogin.
        rs.Close()
        bizObject = Nothing


        Exit Function

' When an error is trapped, the function returns whatever was assigned so far, or False if nothing
' was, which makes Page_Load redirect to Login.aspx.
PageError:

    End Function

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Each link handler here removes any old flag, stores the string "True" under one session key,
    ''' and redirects.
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

    ''' <summary>
    ''' Clears the saved requisition console page and flags a new requisition before going to
    ''' RequisitionSearch.aspx; Imagebutton5 does the same.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Session.Remove("RequisitionConsoleDatagridPage")
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("RequisitionSearch.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        ' Returns to the console page stored in session at login.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Clears the saved requisition console page before opening PurchaseOrderSearch.aspx, as
    ''' ImageButton2 also does.
    ''' </summary>
    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        Session.Remove("RequisitionConsoleDatagridPage")
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub Problems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Session.Remove("RequisitionConsoleDatagridPage")
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    ''' <summary>
    ''' The new page is saved to session before BindData runs, because BindData resets
    ''' CurrentPageIndex from that session value and would otherwise undo the move.
    ''' </summary>
    Private Sub Datagrid4_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid4.PageIndexChanged
        Datagrid4.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Add("ProjectConsoleDatagridPage", Datagrid4.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the C1_Click command from the button column that BindData adds. Each branch ends
    ''' with Redirect, which ends the request, so at most one branch runs.
    ''' </summary>
    Public Sub Datagrid4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "C1_Click" Then

            Dim ID As String
            Dim ConsoleType As String

            ' Takes the row's key from the grid's DataKeys by item index.
            ID = Datagrid4.DataKeys(e.Item.ItemIndex)

            ' Late projects and projects awaiting approval open the same way: clear the project
            ' session fields, remember the row and page, lock the project ID, and open
            ' Project.aspx.
            If Session("ProjectConsoleSearchCriteria") = "LateProjects" Then
                ClearDirtyData()
                Session.Remove("HighlightedProjectID")
                Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", ID)
                Session.Remove("ProjectPageIndex")
                Session.Add("ProjectPageIndex", Datagrid4.CurrentPageIndex)
                Response.Redirect("Project.aspx")
            End If

            If Session("ProjectConsoleSearchCriteria") = "LateProjectItems" Then
                ' Following BindData's column order, cell 1 holds C2 and cell 2 holds C3. If cell
                ' 1 reads "X", the key becomes RecordLockXID and the target page is XTasks.aspx.
                ConsoleType = e.Item.Cells(1).Text
                Dim ConsoleID As String
                ConsoleID = e.Item.Cells(2).Text
                Session.Remove("RecordLock" & ConsoleType & "ID")
                Session.Add("RecordLock" & ConsoleType & "ID", ConsoleID)
                Response.Redirect(ConsoleType & "Tasks.aspx")
            End If

            If Session("ProjectConsoleSearchCriteria") = "ProjectsAwaitingApproval" Then
                ClearDirtyData()
                Session.Remove("HighlightedProjectID")
                Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", ID)
                Session.Remove("ProjectPageIndex")
                Session.Add("ProjectPageIndex", Datagrid4.CurrentPageIndex)
                Response.Redirect("Project.aspx")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Queries the source chosen by ProjectConsoleSearchCriteria and aliases its fields as C1 to
    ''' C7, so one fixed set of seven grid columns fits all three criteria. It then sets the
    ''' headers, restores the saved page and updates the labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Dim rs As New ADODB.Recordset

        Dim iLastRecord As Object
        Dim MaxRows As Object
        Dim SortByField As Object
        Dim SortByOrder As Object
        Dim C2 As BoundColumn
        Dim C3 As BoundColumn
        Dim C4 As BoundColumn
        Dim C5 As BoundColumn
        Dim C6 As BoundColumn
        Dim C7 As BoundColumn


        Dim DisplayColumn As String
        Dim SearchField As String
        Dim ColumnName As String
        Dim ColumnOwner As String
        Dim ColumnStatus As String
        Dim ColumnManager As String
        Dim ColumnActualStart As String
        Dim ColumnStartDate As String
        Dim ColumnProposedEnd As String

        Dim iFirstRecord As Integer
        Dim iLastRecord2 As Integer

        MaxRows = Session("MaxRows")
        SortByField = Session("gbl_SortByField")
        SortByOrder = Session("gbl_SortByOrder")

        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")

        ' Each criterion block sets the aliased field list, the seven header texts, the filter and
        ' the sort before calling EAGet.
        If Session("ProjectConsoleSearchCriteria") = "LateProjects" Then
            DisplayColumn = "ProjectID as C1, ProjectName as C2, Status as C3, Manager as C4, Owner as C5, ActualStart as C6, ProposedEnd as C7 "

            ColumnName = "ProjectID"
            ColumnOwner = "Name"
            ColumnStatus = "Status"
            ColumnManager = "Manager"
            ColumnActualStart = "Owner"
            ColumnStartDate = "Actual Start"
            ColumnProposedEnd = "Proposed End"

            Dim dtNow As Date = Now()
            ' A project is late when it is not Rejected, Completed or Cancelled, has no ActualEnd,
            ' and has a ProposedEnd before now. Now is formatted without zero padding.
            SearchField = "Status <> 'Rejected' And Status <> 'Completed' And Status <> 'Cancelled' and ActualEnd is NULL and ProposedEnd < '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            rs = bizObject.EAGet("Project", DisplayColumn, SearchField, , 9999, , "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        If Session("ProjectConsoleSearchCriteria") = "ProjectsAwaitingApproval" Then
            DisplayColumn = "ProjectID as C1, ProjectName as C2, Status as C3, Manager as C4, Owner as C5, ActualStart as C6, ProposedEnd as C7 "

            ColumnName = "ProjectID"
            ColumnOwner = "Name"
            ColumnStatus = "Status"
            ColumnManager = "Manager"
            ColumnActualStart = "Owner"
            ColumnStartDate = "Actual Start"
            ColumnProposedEnd = "Proposed End"

            ' Awaiting approval means a Status of exactly 'Proposed', with no date condition.
            SearchField = "Status = 'Proposed'"

            rs = bizObject.EAGet("Project", DisplayColumn, SearchField, , 9999, , "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        If Session("ProjectConsoleSearchCriteria") = "LateProjectItems" Then
            DisplayColumn = "ProjectItemID as C1, ItemName as C2, Description as C3, Status as C4, AssignedTo as C5, ActualStartDate as C6, ProposedEndDate as C7 "

            ColumnName = "ProjectItemID"
            ColumnOwner = "ItemName"
            ColumnStatus = "Description"
            ColumnManager = "Status"
            ColumnActualStart = "AssignedTo"
            ColumnStartDate = "Actual Start"
            ColumnProposedEnd = "Proposed End"

            Dim dtNow As Date = Now()
            ' Same late rule as for projects, applied to the ProjectItem date fields ActualEndDate
            ' and ProposedEndDate.
            SearchField = "Status <> 'Rejected' And Status <> 'Completed' And Status <> 'Cancelled' and ActualEndDate is NULL and ProposedEndDate < '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            ' Late items are sorted by ProposedEndDate ascending, so the longest-overdue come
            ' first; both project lists sort by ProjectID descending.
            rs = bizObject.EAGet("ProjectItem", DisplayColumn, SearchField, , 9999, , "ProposedEndDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        ' The recordset count is the total across all pages and is shown as the "of" figure in
        ' NumLabel.
        iLastRecord = rs.RecordCount

        Dim adap As New System.Data.OleDb.OleDbDataAdapter

        Dim ds As New System.Data.DataSet()
        ' OleDbDataAdapter copies the ADO recordset into a DataTable named "Results", which is the
        ' only table and is read as Tables(0).
        adap.Fill(ds, rs, "Results")
        ' Columns are cleared first, because this method runs on several postbacks and each call
        ' adds the full set again.
        Datagrid4.Columns.Clear()

        ' The first column renders C1 as a clickable link whose CommandName matches the test in
        ' Datagrid4_Click.
        Dim bc As New ButtonColumn
        bc.HeaderText = ColumnName
        bc.DataTextField = "C1"
        bc.CommandName = "C1_Click"
        bc.ItemStyle.ForeColor = Drawing.Color.Blue
        bc.ItemStyle.Width = Unit.Pixel(8)
        Datagrid4.Columns.Add(bc)

        C2 = New BoundColumn
        C2.HeaderText = ColumnOwner
        C2.DataField = "C2"
        Datagrid4.Columns.Add(C2)

        C3 = New BoundColumn
        C3.HeaderText = ColumnStatus
        C3.DataField = "C3"
        Datagrid4.Columns.Add(C3)

        C4 = New BoundColumn
        C4.HeaderText = ColumnManager
        C4.DataField = "C4"
        ' Only the C4 column gets a fixed width of 125 pixels; the others size to their content.
        C4.ItemStyle.Width = Unit.Pixel(125)
        Datagrid4.Columns.Add(C4)

        C5 = New BoundColumn
        C5.HeaderText = ColumnActualStart
        C5.DataField = "C5"
        Datagrid4.Columns.Add(C5)

        C6 = New BoundColumn
        C6.HeaderText = ColumnStartDate
        C6.DataField = "C6"
        Datagrid4.Columns.Add(C6)

        C7 = New BoundColumn
        C7.HeaderText = ColumnProposedEnd
        C7.DataField = "C7"
        Datagrid4.Columns.Add(C7)

        'Data Bind on reload
        ' A saved page is restored before the bind when the result still reaches it.
        If IsNothing(Session("ProjectConsoleDatagridPage")) OrElse Session("ProjectConsoleDatagridPage") * Datagrid4.PageSize >= ds.Tables(0).Rows.Count Then
            ' With a PageSize of 10 and 25 rows, saved page 2 starts at row 20, which is under 25,
            ' so it is kept. Saved page 3 starts at row 30, which is 25 or more, so the grid falls
            ' back to page 0.
            Datagrid4.CurrentPageIndex = 0
        Else
            Datagrid4.CurrentPageIndex = Session("ProjectConsoleDatagridPage")
        End If
        Datagrid4.DataSource = ds.Tables(0)
        Datagrid4.DataBind()

        ' No rows hides the grid and page label and shows a "No … found" message that names the
        ' criterion.
        If Datagrid4.Items.Count = 0 Then
            PageLabel1.Visible = False
            Datagrid4.Visible = False
            NumLabel.Text = "No " & Session("ProjectConsoleSearchCriteria") & " found that meet this criteria"
            NumLabel.Visible = True
            NumLabel.ForeColor = White
        Else
            ' CurrentPageIndex is zero-based, so one is added for display.
            PageLabel1.Text = "Viewing Page " & Datagrid4.CurrentPageIndex + 1 & " of " & Datagrid4.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White
            Datagrid4.Visible = True
            ' The range assumes 10 rows per page: page index 2 gives 3*10-9 = 21, and with 4 items
            ' on that page the range reads 21-24.
            iFirstRecord = (Datagrid4.CurrentPageIndex + 1) * 10
            iFirstRecord = iFirstRecord - 9
            iLastRecord2 = iFirstRecord + Datagrid4.Items.Count - 1
            NumLabel.Text = "Displaying " & iFirstRecord & "-" & iLastRecord2 & " of " & iLastRecord & " " & Session("ProjectConsoleSearchCriteria") & " Found"
            NumLabel.ForeColor = White
        End If

        ' The adapter is disposed and the business object released after the grid holds its own
        ' DataTable.
        adap.Dispose()
        bizObject = Nothing

        Exit Sub

' Under the trap, any error in the query or bind ends the method silently, leaving the grid as it
' was.
PageError:

    End Sub

    Private Sub Imagebutton5_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton5.Click
        Session.Remove("RequisitionConsoleDatagridPage")
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("RequisitionSearch.aspx")
    End Sub

    ''' <summary>
    ''' Same as Button2: switches to late project items, forgets the saved page, and rebinds.
    ''' </summary>
    Private Sub Imagebutton3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton3.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjectItems")
        BindData()
    End Sub

    ''' <summary>
    ''' Removes the project field entries kept in session, before another project is opened from the
    ''' grid.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("ProjectID")
        Session.Remove("ProjectDBID")
        Session.Remove("ProjectName")
        Session.Remove("ProjectStatus")
        Session.Remove("ProjectPriority")
        Session.Remove("ProjectLocation")
        Session.Remove("ProjectImpact")
        Session.Remove("ProjectSLA")
        Session.Remove("ProjectComment")
        Session.Remove("ProjectOwner")
        Session.Remove("ProjectManager")
        Session.Remove("ProjectSteeringCommitteeList")
        Session.Remove("ProjectProjectPlayerList")
        Session.Remove("ProjectCommittee")
        Session.Remove("ProjectProjectPlayer")
        Session.Remove("ProjectProposedStart")
        Session.Remove("ProjectActualStart")
        Session.Remove("ProjectProposedEnd")
        Session.Remove("ProjectActualEnd")
        Session.Remove("ProjectDeadline")
        Session.Remove("ProjectAuditDate")
        Session.Remove("ProjectCompany")
        Session.Remove("ProjectBusinessUnit")
        Session.Remove("ProjectSiteDropDown")
        Session.Remove("ProjectOrganization")
        Session.Remove("ProjectDepartment")
        Session.Remove("ProjectAssignedTo")
        Session.Remove("ProjectTier1")
        Session.Remove("ProjectTier2")
        Session.Remove("ProjectTier3")
        Session.Remove("ProjectTier4")
    End Sub

    ''' <summary>
    ''' Same as Button3: switches to projects awaiting approval and starts from the first page.
    ''' </summary>
    Private Sub Imagebutton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton1.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "ProjectsAwaitingApproval")
        BindData()
    End Sub

    ''' <summary>
    ''' Dropping the saved page before binding makes a new criterion always open on page 0.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjectItems")
        BindData()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "ProjectsAwaitingApproval")
        BindData()
    End Sub

    ''' <summary>
    ''' Same as Imagebutton4: lists late projects from the first page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjects")
        BindData()
    End Sub

    Private Sub Imagebutton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton4.Click
        Session.Remove("ProjectConsoleDatagridPage")
        Session.Remove("ProjectConsoleSearchCriteria")
        Session.Add("ProjectConsoleSearchCriteria", "LateProjects")
        BindData()
    End Sub

    ''' <summary>
    ''' Goes back to RequisitionConsole.aspx without changing any session state.
    ''' </summary>
    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub
End Class
