Imports System.Web.UI.WebControls

''' <summary>
''' Web form where administrators list, add, change and delete report definitions. Each definition
''' holds a name, a file name, a comment, a module and a semicolon-joined list of parameter tokens.
''' All data access goes through a late-bound COM business object created with CreateObject, which
''' returns ADODB recordsets. The current selection is carried between requests in session keys:
''' HighlightedReportID holds a grid row index on the current page, RecordLockReportID holds the
''' report key, and ReportAdministrationPageIndex holds the grid page.
''' </summary>
Public Class ReportAdministration
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ReportSelect As System.Web.UI.WebControls.Button
    Protected WithEvents ReportPreview As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Module picker. Page_Load fills it once. Item 0 is a blank placeholder, followed by the
    ''' licensed modules and then "Administration".
    ''' </summary>
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ReportName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ReportComment As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveReport As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteReport As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the key of the report being edited. When it is empty, SaveReport_Click inserts a new
    ''' row instead of updating one.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Item positions 0 to 23 must stay in the same order as the parameter tokens tested in
    ''' Page_Load and appended in SaveReport_Click, because both use the index alone.
    ''' </summary>
    Protected WithEvents ParameterCheckBox As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ReportFileName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on every request before Page_Load. Besides the designer call, it builds a folder path
    ''' from session ReportsURL that is used only inside this method.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        Dim reportsdir As String
        ' Appends a trailing backslash when it is missing, so "Reports" becomes "Reports\" and a
        ' file name can be joined directly.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            reportsdir = Session("ReportsURL") & "\"
        Else
            reportsdir = Session("ReportsURL")
        End If

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When session Tracing is the string "False", any runtime error jumps to PageError at the
        ' end of the method and the rest of the load is skipped quietly; otherwise errors
        ' propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ' Contact logins are sent back to their console page before any of the admin setup runs.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then Response.Redirect(Session("ConsolePage"))

        ' Applies the stored locale id only when it is present and non-zero. Both tests are
        ' evaluated because And does not short-circuit.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        'Check to see if the Session variable representing a valid login is present.
        'If it isn't, redirect to the Login screen and specify that it was due to a Session Timeout.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ErrorMessage.Text = ""
        Dim obj_eaobj As Object
        'EasyAccess component
        Dim obj_rs As ADODB.Recordset
        Dim ReportID As Object ' Variable to control Report Configuration.
        ' The report key is set by DataGrid1_Click and decides, on a fresh request, whether the
        ' form is filled from the database.
        ReportID = Session("RecordLockReportID") ' Get Report ID if it exists.

        'Added to redirect user to the page that was requested prior to Login/Time Out
        If Not IsNothing(Session("GoToPage")) Then
            ' Session GoToPage is removed before the redirect, so the stored page is followed only
            ' once.
            Dim GoToPage As String = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' StillLoggedIn is always called, but for LDAP-Agent logins its result is ignored and they
        ' are never sent to the login page here.
        If Not StillLoggedIn() And Not Session("LoginType") = "LDAP-Agent" Then
            'If the user hasn't Logged in, send 'em to the Login Screen.
            Response.Redirect("Login.aspx")
        End If

        ' Remembers the referring page only on a first request, so postbacks to this page do not
        ' overwrite it.
        If Not Me.Page.IsPostBack And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        'Create a new LinkButton object.  -- Added for Bullet Proofing.
        Dim lnkBtn As New LinkButton
        lnkBtn.Text = "Start New Incident"

        If Not Me.Page.IsPostBack Then
            ' Resets the console search mode to Incidents only on the first request, not on
            ' postbacks.
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        'Added to redirect user to the page that was requested prior to Login/Time Out
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' bind report types to dropdown
        obj_rs = New ADODB.Recordset

        ' The list is filled only while it is empty. View state keeps the items on postbacks, so
        ' the module query runs once per visit. At most 100 licensed modules are returned in
        ' ascending order.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            obj_eaobj = CreateObject("EasyAccess.biz")
            obj_rs = obj_eaobj.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Positions the recordset at its first row when there is one. An empty result simply
            ' skips the loop, which leaves only the blank item and "Administration".
            If Not obj_rs.EOF Then obj_rs.MoveFirst()
            While Not obj_rs.EOF
                EAModule.Items.Add(obj_rs.Fields("EAModule").Value)
                obj_rs.MoveNext()
            End While
            obj_rs.Close()
            obj_eaobj = Nothing
            EAModule.Items.Add("Administration")
        End If

        ' Fills the form only on a non-postback request that carries a selected report key, which
        ' is the request DataGrid1_Click redirects to. When no row matches, the method exits
        ' before BindData, so the grid is not bound on that request.
        If ((Not ReportID Is Nothing) And Not Me.Page.IsPostBack) Then
            obj_eaobj = CreateObject("EasyAccess.biz")
            obj_rs = obj_eaobj.EAGet("Report", "*", "ReportID = " & ReportID, 1, "ReportID Asc", _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)
            If obj_rs.EOF Then
                obj_rs.Close()
                obj_eaobj = Nothing
                Exit Sub
            End If
            If Not IsDBNull(obj_rs.Fields("ReportName").Value) Then _
                            ReportName.Text = obj_rs.Fields("ReportName").Value
            If Not IsDBNull(obj_rs.Fields("ReportFilename").Value) Then _
                ReportFileName.Text = obj_rs.Fields("ReportFileName").Value
            If Not IsDBNull(obj_rs.Fields("ReportComment").Value) Then _
                ReportComment.Text = obj_rs.Fields("ReportComment").Value
            If Not IsDBNull(obj_rs.Fields("ReportID").Value) Then
                DBID.Text = obj_rs.Fields("ReportID").Value
            End If
            If Not IsDBNull(obj_rs.Fields("ReportParameters").Value) Then
                ' Tokens are matched as substrings of the stored list and map to fixed checkbox
                ' indexes. For example, "ReportStartDate;ReportTier2" selects items 0 and 11.
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportStartDate") Then _
                    ParameterCheckBox.Items(0).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportEndDate") Then _
                    ParameterCheckBox.Items(1).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportAssetID") Then _
                    ParameterCheckBox.Items(2).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportComponent") Then _
                    ParameterCheckBox.Items(3).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportContactID") Then _
                    ParameterCheckBox.Items(4).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportCompanyID") Then _
                    ParameterCheckBox.Items(5).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportAgentID") Then _
                    ParameterCheckBox.Items(6).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportGroupID") Then _
                    ParameterCheckBox.Items(7).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportPriority") Then _
                    ParameterCheckBox.Items(8).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportStatus") Then _
                    ParameterCheckBox.Items(9).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportTier1") Then _
                    ParameterCheckBox.Items(10).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportTier2") Then _
                    ParameterCheckBox.Items(11).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportTier3") Then _
                    ParameterCheckBox.Items(12).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportTier4") Then _
                    ParameterCheckBox.Items(13).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportProblemID") Then _
                    ParameterCheckBox.Items(14).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportKnownErrorID") Then _
                    ParameterCheckBox.Items(15).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportProjectName") Then _
                    ParameterCheckBox.Items(16).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportProjectItem") Then _
                    ParameterCheckBox.Items(17).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportChangeID") Then _
                    ParameterCheckBox.Items(18).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportTaskID") Then _
                    ParameterCheckBox.Items(19).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportImplementorGroup") Then _
                    ParameterCheckBox.Items(20).Selected = True
                ' "ReportImplementor" is a prefix of "ReportImplementorGroup", so the group token
                ' is removed before searching. A stored list holding only "ReportImplementorGroup"
                ' therefore leaves item 21 clear.
                If InStr(Replace(obj_rs.Fields("ReportParameters").Value, "ReportImplementorGroup", ""), "ReportImplementor") Then _
                    ParameterCheckBox.Items(21).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportAssetLocation") Then _
                    ParameterCheckBox.Items(22).Selected = True
                If InStr(obj_rs.Fields("ReportParameters").Value, "ReportProjectOwner") Then _
                    ParameterCheckBox.Items(23).Selected = True
            End If
            If Not IsDBNull(obj_rs.Fields("EAModule").Value) Then
                ' The stored module is shown by overwriting the text of item 0 rather than by
                ' selecting a matching entry. SaveReport_Click later reads it back through
                ' SelectedItem.Text.
                EAModule.SelectedIndex = 0
                EAModule.SelectedItem.Text = obj_rs.Fields("EAModule").Value
            End If
            obj_rs.Close()
            obj_eaobj = Nothing
        End If
        ' The saved page index is applied before BindData so the grid shows the page the
        ' highlighted row index refers to.
        If Not IsNothing(Session("ReportAdministrationPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ReportAdministrationPageIndex")
        End If
        BindData()
        ' HighlightedReportID is a row index within the current page, not a report key. When it is
        ' present, the row is painted, delete is enabled and the save button switches to modify
        ' mode.
        If Not IsNothing(Session("HighlightedReportID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedReportID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeleteReport.Enabled = True
            SaveReport.Text = "Modify Report"
        Else
            DeleteReport.Enabled = False
            SaveReport.Text = "Save Report"
        End If

' Target of On Error. It is empty, so a failure just ends the handler with whatever was already
' rendered.
PageError:

    End Sub

    ''' <summary>
    ''' Asks the COM object whether the current login has admin permission. If an error jumps to
    ''' PageError, the function returns the Boolean default, False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim obj_eaobj As Object
        Dim RetVal As Boolean
        Dim LoginID As String = Session("LoginID")
        obj_eaobj = CreateObject("EasyAccess.biz")
        ' The login id is passed twice, once as the login to check and once as the caller's
        ' identity alongside the login type and session id.
        RetVal = obj_eaobj.CheckAdminPermission(LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj_eaobj = Nothing
        Return RetVal
PageError:
    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Opens Help screen.
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    'If the user wants to Logout, clear the Session variables and send them to the login page.
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Abandoning the session drops every session key this page relies on, including the
        ' selection and page index.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Abandon()
        Response.Redirect("Login.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Looks for the login first among agents and then among LDAP logins. The result is True unless
    ''' no row is found, the agent status is null, or the status is "Logged Out". An error routed to
    ''' PageError returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PageError
        'Clean the LoginID and replace any ' characters with two ''
        Dim id As String = Replace(Session("LoginID"), "'", "''")
        Dim obj_eaobj As Object
        Dim rs_status As ADODB.Recordset
        obj_eaobj = CreateObject("EasyAccess.biz")
        rs_status = obj_eaobj.EAGet("Agents", "Status", "AgentID ='" & id & "'", 1, "AgentID Asc", _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No agent row was found, so the same id is looked up in the LDAP login table before
        ' deciding.
        If rs_status.EOF Then
            StillLoggedIn = False
            rs_status.Close()
            obj_eaobj = Nothing
            obj_eaobj = CreateObject("EasyAccess.biz")
            rs_status = obj_eaobj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & id & "'", 1, "LDAPLoginID Asc", _
                                        Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs_status.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs_status.Fields("Status").Value) AndAlso rs_status.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            'Move to the beginning of the Recordset...
            rs_status.MoveFirst()
            ' For agents, a null status counts as not logged in, unlike the LDAP branch above.
            If IsDBNull(rs_status.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs_status.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        ' Closes whichever recordset the last query produced; the first one was already closed in
        ' the LDAP branch.
        rs_status.Close()
        obj_eaobj = Nothing
PageError:
    End Function
    'The following functions are extra code inherited from a previous page.
    'They were not relocated so that the *Exit* button would function in the same way in both windows.

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Navigation only; it leaves the session untouched.
        Response.Redirect("AgentLogins.aspx")
    End Sub
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")

    End Sub
    Private Sub IncidentConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to "True" and Priority1Redirect to "False" before opening the
    ''' search page. LinkButton1_Click sets the same pair the other way round, so exactly one is
    ''' "True".
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Response.Redirect("Search.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Mirror of LinkButton2_Click with the two session flags swapped.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
PageError:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        'Starts a new Incident.
        Session.Remove("StartNewIncident")
        ' The flag is removed and re-added so it is "True" whatever value it held before
        ' Incident.aspx is opened.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' The console page comes from the session, so its target depends on the login type set
    ''' elsewhere.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        'Opens Main Console.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ReportPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportPreview.Click
        Response.Redirect("ReportPreview.aspx")
    End Sub

    Private Sub ReportSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportSelect.Click
        Response.Redirect("ReportSelection.aspx")
    End Sub

    ''' <summary>
    ''' Stores the new page and clears the highlight, because a row index from the old page would
    ''' point at a different report on the new one.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'set current page index to page clicked
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        'make sure to clear highlighted incident ID and execute the code for all items
        Session.Remove("ReportAdministrationPageIndex")
        Session.Add("ReportAdministrationPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedReportID")
        'rebind dataset to grid
        BindData()
    End Sub

    ''' <summary>
    ''' Handles clicks in the ReportID button column. It saves the row index, the report key from
    ''' DataKeys and the current page, then redirects to this page so that a fresh non-postback load
    ''' fills the form. Page_Load fills the form only when the request is not a postback.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "ReportID_Click" Then
            Dim Reportid As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedReportID")
            Session.Add("HighlightedReportID", e.Item.ItemIndex)
            Session.Remove("RecordLockReportID")
            Session.Add("RecordLockReportID", Reportid)
            Session.Remove("ReportAdministrationPageIndex")
            Session.Add("ReportAdministrationPageIndex", DataGrid1.CurrentPageIndex)
            ' The redirect ends this request. The stored session keys are what carry the selection
            ' into the next load.
            Response.Redirect("ReportAdministration.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Fetches every report (up to 99999 rows, ordered by module), copies the ADO recordset into a
    ''' DataSet, rebuilds the grid columns, binds them and sets the paging labels. It is called on
    ''' every load and after each change.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim obj_eaobj As Object
        Dim rs As New ADODB.Recordset
        'EASearch component
        obj_eaobj = CreateObject("EasyAccess.biz")
        rs = obj_eaobj.EAGet("Report", "*", "1=1", 99999, "EAModule Asc", _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Retrieve number of records returned. Used to set label
        Dim rowcount

        ' Total row count taken before the fill. It is used as the "of N" figure in the label.
        rowcount = rs.RecordCount

        'Translate recordset to dataset, so that it can be bound to grid.
        Dim da As New System.Data.OleDb.OleDbDataAdapter
        Dim ds As New System.Data.DataSet
        ' OleDbDataAdapter.Fill accepts an ADO recordset and copies its rows into the table named
        ' "Results", which becomes Tables(0).
        da.Fill(ds, rs, "Results")

        'clear datagrid so autogenerated columns do not conflict with prespecified columns.
        DataGrid1.Columns.Clear()

        'Instantiate button column explicitly, so that we may access the CommandName and DataTextField properties
        Dim btncol As New ButtonColumn

        'set header text
        btncol.HeaderText = "ReportID"

        'set text shown to user
        btncol.DataTextField = "ReportID"

        'set command name property so that routine knows how to handle clicks
        btncol.CommandName = "ReportID_Click"
        ' The button column shows each report key, and its CommandName is what DataGrid1_Click
        ' tests for.
        btncol.ItemStyle.ForeColor = System.Drawing.Color.Blue

        'add column to grid
        DataGrid1.Columns.Add(btncol)

        'Instantiate bound column explicitly, so that we may access various properties

        Dim bdcol As New BoundColumn

        'set columns headertext
        bdcol.HeaderText = "Report Name"

        'set database field to bind to
        bdcol.DataField = "ReportName"

        DataGrid1.Columns.Add(bdcol)
        Dim bdcol0 As New BoundColumn

        'set columns headertext
        bdcol0.HeaderText = "Report FileName"

        'set database field to bind to
        bdcol0.DataField = "ReportFilename"

        DataGrid1.Columns.Add(bdcol0)

        Dim bdcol1 As New BoundColumn

        'set columns headertext
        bdcol1.HeaderText = "Module"

        'set database field to bind to
        bdcol1.DataField = "EAModule"

        DataGrid1.Columns.Add(bdcol1)

        Dim bdcol2 As New BoundColumn
        bdcol2.HeaderText = "Parameters"

        'set database field to bind to
        bdcol2.DataField = "ReportParameters"

        DataGrid1.Columns.Add(bdcol2)

        Dim bdcol3 As New BoundColumn
        bdcol3.HeaderText = "Comment"

        'set database field to bind to
        bdcol3.DataField = "ReportComment"

        DataGrid1.Columns.Add(bdcol3)

        ' Columns are cleared and re-added on each call, so they never accumulate across
        ' postbacks.
        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. A search string in session beginning
        ' with "1=2" blanks the count label instead of showing "No Reports found.".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Reports found."
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' The page index is zero-based, so index 2 is shown as "Viewing Page 3 of N".
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The numbering assumes 20 rows per page. For page index 2, the first row is (3*20)-19
            ' = 41, and with 7 items on the page the last is 41+7-1 = 47, giving "Displaying 41-47
            ' of N".
            Dim CurrPage As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim TopItem As Integer = CurrPage + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & CurrPage & "-" & TopItem & " of " & rowcount & " Reports Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ' Disposes the adapter and releases the COM reference. Both steps are skipped if an error
        ' jumps to PageError.
        da.Dispose()
        obj_eaobj = Nothing
PageError:
    End Sub

    ''' <summary>
    ''' Validates the form, builds the parameter list, works out the file name, stores an uploaded
    ''' file for new entries, and then inserts or updates the report row before rebinding the grid.
    ''' </summary>
    Private Sub SaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveReport.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim obj_eaobj As Object

        Dim XMLData(255) As Object
        Dim TheRecordset As New ADODB.Recordset
        Dim id As String
        Dim StatusID As Long
        Dim NewID As String
        Dim FileName As String

        ' Each failed check writes a client-side alert into the response and stops without saving.
        If Trim(ReportName.Text) = "" Then
            Response.Write("<script language=""vbscript"">alert(""Please enter the Report Name."")</script>")
            Exit Sub
        End If
        ' A new entry needs either a typed file name or an uploaded file.
        If IsNothing(Session("HighlightedReportID")) Then 'This is a new entry.
            If Trim(ReportFileName.Text = "") And Trim(FileInput.PostedFile.FileName) = "" Then
                Response.Write("<script language=""vbscript"">alert(""Please enter the Report Filename."")</script>")
                Exit Sub
            End If
        ElseIf Trim(ReportFileName.Text) = "" And Trim(FileInput.PostedFile.FileName) = "" Then
            Response.Write("<script language=""vbscript"">alert(""Please enter the Report Filename."")</script>")
            Exit Sub
        End If
        ' The blank placeholder in item 0 means no module was chosen.
        If EAModule.SelectedItem.Text = " " Then
            Response.Write("<script language=""vbscript"">alert(""Please select the Module this report is for."")</script>")
            Exit Sub
        End If
        Dim Parameters As String
        ' Tokens are appended in checkbox order and joined with ";". For example, items 0, 1 and 9
        ' give "ReportStartDate;ReportEndDate;ReportStatus", which is the format Page_Load parses.
        If ParameterCheckBox.Items(0).Selected Then
            Parameters = "ReportStartDate"
        End If
        If ParameterCheckBox.Items(1).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportEndDate" _
            Else Parameters = "ReportEndDate"
        End If
        If ParameterCheckBox.Items(2).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportAssetID" _
            Else Parameters = "ReportAssetID"
        End If
        If ParameterCheckBox.Items(3).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportComponent" _
            Else Parameters = "ReportComponent"
        End If
        If ParameterCheckBox.Items(4).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportContactID" _
            Else Parameters = "ReportContactID"
        End If
        If ParameterCheckBox.Items(5).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportCompanyID" _
            Else Parameters = "ReportCompanyID"
        End If
        If ParameterCheckBox.Items(6).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportAgentID" _
            Else Parameters = "ReportAgentID"
        End If
        If ParameterCheckBox.Items(7).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportGroupID" _
            Else Parameters = "ReportGroupID"
        End If
        If ParameterCheckBox.Items(8).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportPriority" _
            Else Parameters = "ReportPriority"
        End If
        If ParameterCheckBox.Items(9).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportStatus" _
            Else Parameters = "ReportStatus"
        End If

        If ParameterCheckBox.Items(10).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportTier1" _
            Else Parameters = "ReportTier1"
        End If

        If ParameterCheckBox.Items(11).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportTier2" _
            Else Parameters = "ReportTier2"
        End If

        If ParameterCheckBox.Items(12).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportTier3" _
            Else Parameters = "ReportTier3"
        End If

        If ParameterCheckBox.Items(13).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportTier4" _
            Else Parameters = "ReportTier4"
        End If

        If ParameterCheckBox.Items(14).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportProblemID" _
            Else Parameters = "ReportProblemID"
        End If
        If ParameterCheckBox.Items(15).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportKnownErrorID" _
            Else Parameters = "ReportKnownErrorID"
        End If
        If ParameterCheckBox.Items(16).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportProjectName" _
            Else Parameters = "ReportProjectName"
        End If
        If ParameterCheckBox.Items(17).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportProjectItem" _
             Else Parameters = "ReportProjectItem"
        End If
        If ParameterCheckBox.Items(18).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportChangeID" _
             Else Parameters = "ReportChangeID"
        End If
        If ParameterCheckBox.Items(19).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportTaskID" _
             Else Parameters = "ReportTaskID"
        End If
        If ParameterCheckBox.Items(20).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportImplementorGroup" _
             Else Parameters = "ReportImplementorGroup"
        End If
        If ParameterCheckBox.Items(21).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportImplementor" _
             Else Parameters = "ReportImplementor"
        End If
        If ParameterCheckBox.Items(22).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportAssetLocation" _
             Else Parameters = "ReportAssetLocation"
        End If
        If ParameterCheckBox.Items(23).Selected Then
            If Len(Parameters) > 0 Then Parameters = Parameters & ";" & "ReportProjectOwner" _
             Else Parameters = "ReportProjectOwner"
        End If

        'END OF VALIDATIONS
        If Not IsNothing(Session("HighlightedReportID")) Then
            ' When modifying, the typed file name is kept as it is and no upload is stored.
            FileName = ReportFileName.Text
        Else
            ' For a new entry, a typed name takes priority over the uploaded file's name, and the
            ' text box is filled with whichever name is used.
            If Trim(ReportFileName.Text) <> "" Then
                FileName = ReportFileName.Text
            Else
                FileName = FileInput.PostedFile.FileName
            End If
            If Trim(ReportFileName.Text) = "" Then ReportFileName.Text = FileName
            Dim intpos As Integer = 1
            ' Strips directory parts one backslash at a time. "C:\Temp\sales.rpt" becomes
            ' "Temp\sales.rpt" and then "sales.rpt"; InStr then returns 0 and Mid from position 1
            ' keeps the name whole, which ends the loop.
            While intpos <> 0
                intpos = InStr(FileName, "\")
                FileName = Mid(FileName, intpos + 1)
            End While
        End If

        Dim reportsdir As String
        ' The upload is written only for new entries. ReportFilePath throws for names that resolve
        ' outside the reports folder, and that error jumps to PageError before anything is saved.
        If IsNothing(Session("HighlightedReportID")) Then
            reportsdir = ReportFilePath(FileName)
            FileInput.PostedFile.SaveAs(reportsdir)
        End If
        'File copy complete.

        'Save data
        'XMLData from inputs
        'Assign arguments to the XMLData Array.

        XMLData(0) = "ReportName = " & "'" & Replace(ReportName.Text, "'", "''") & "'"
        ' Each entry is a "Field = 'value'" assignment passed to the COM save or update call.
        ' Single quotes in free text are doubled so they stay inside the literal.
        XMLData(1) = "ReportFileName = " & "'" & Replace(FileName, "'", "''") & "'"
        XMLData(2) = "ReportComment = " & "'" & Replace(ReportComment.Text, "'", "''") & "'"
        XMLData(3) = "ReportParameters = " & "'" & Replace(Parameters, "'", "''") & "'"
        XMLData(4) = "EAModule = " & "'" & EAModule.SelectedItem.Text & "'"

        ' An empty key means insert. The new key is written back into DBID, so a second click on
        ' the same form updates that row instead of inserting another.
        If DBID.Text = "" Then 'Assume a new ReportID has to be created
            obj_eaobj = CreateObject("EasyAccess.biz")
            NewID = obj_eaobj.EASave("Report", "ReportID", XMLData, _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj_eaobj = Nothing
            DBID.Text = NewID
        Else
            'GET info from Report Configuration fields and add to call
            Dim whereclause As String = "ReportID = " & Val(DBID.Text)
            id = Session("LoginID")
            StatusID = DBID.Text

            obj_eaobj = CreateObject("EasyAccess.biz")
            NewID = obj_eaobj.EAUpdate(StatusID, "Report", whereclause, _
                                        id, XMLData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj_eaobj = Nothing
        End If
        ' Switches the button to modify mode to match the key now held in DBID.
        SaveReport.Text = "Modify Report"
        BindData()
PageError:
    End Sub

    ''' <summary>
    ''' Runs after the user confirms a delete. It removes the report row, then the report file, then
    ''' resets the form, the selection keys and the grid to page 0. If the file path is rejected or
    ''' the delete fails, the reset is skipped.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Dim obj_eaobj As Object
        Dim obj_rs As New ADODB.Recordset
        Dim ReportID, rc As Object 'Delete recordcount
        'Delete selected Report record.
        ReportID = Val(DBID.Text)
        obj_eaobj = CreateObject("EasyAccess.biz")
        rc = obj_eaobj.EADelete("Report", "ReportID = " & ReportID, _
                                    Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj_eaobj = Nothing
        'Delete Report File.
        Dim reportsdir As String = ReportFilePath(ReportFileName.Text)
        ' The file path is resolved through ReportFilePath, so only a file inside the reports
        ' folder can be deleted here.
        System.IO.File.Delete(reportsdir)

        ReportName.Text = ""
        ReportComment.Text = ""
        ParameterCheckBox.Items(0).Selected = False
        ParameterCheckBox.Items(1).Selected = False
        EAModule.SelectedIndex = 0
        ReportFileName.Text = ""
        DBID.Text = ""
        Yes.Enabled = False
        No.Enabled = False
        DeleteReport.Text = "Delete Report"
        SaveReport.Text = "Save Report"
        Session.Remove("HighlightedReportID")
        Session.Remove("RecordLockReportID")
        Session.Remove("ReportAdministrationPageIndex")
        ' Page index 0 is stored as well as applied, so the next load keeps the grid on the first
        ' page.
        Session.Add("ReportAdministrationPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()
PageError:
    End Sub

    ''' <summary>
    ''' Resolves a file name against the folder in session ReportsURL and returns the full path. It
    ''' throws when the result lies outside that folder or equals the folder itself. For example,
    ''' "..\x.rpt" resolves above the folder and is rejected, and an empty name gives the folder's
    ''' own path and is rejected too.
    ''' </summary>
    Private Function ReportFilePath(ByVal fileName As String) As String
        Dim basedir As String = System.IO.Path.GetFullPath(Session("ReportsURL"))
        ' Adds the trailing separator so that a sibling folder whose name merely begins with the
        ' same text does not pass the StartsWith test.
        If Right(basedir, 1) <> "\" Then basedir = basedir & "\"
        ' Both the base and the combined path are normalised by GetFullPath, so the prefix
        ' comparison is made between equivalent absolute forms.
        Dim fullbase As String = System.IO.Path.GetFullPath(basedir)
        Dim fullpath As String = System.IO.Path.GetFullPath(basedir & fileName)
        If Not fullpath.StartsWith(fullbase, System.StringComparison.OrdinalIgnoreCase) _
            OrElse fullpath.Length = fullbase.Length Then
            Throw New System.ArgumentException("Invalid report file name.")
        End If
        Return fullpath
    End Function

    ''' <summary>
    ''' First step of a two-step delete. It needs a loaded report, then disables itself and enables
    ''' Yes and No; the actual deletion happens only in Yes_Click.
    ''' </summary>
    Private Sub DeleteReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteReport.Click
        If ReportName.Text = "" Then
            Response.Write("<script language=""vbscript"">alert(""Please select a  Report."")</script>")
            Exit Sub
        End If
        DeleteReport.Text = "Are you sure?"
        DeleteReport.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the confirmation and restores the delete button without touching the data.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteReport.Enabled = True
        DeleteReport.Text = "Delete Report"
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' Empties the form, all 24 checkboxes and the selection keys, then shows page 0 of the grid.
    ''' After this the next save is treated as a new entry.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ReportName.Text = ""
        ReportComment.Text = ""
        ParameterCheckBox.Items(0).Selected = False
        ParameterCheckBox.Items(1).Selected = False
        ParameterCheckBox.Items(2).Selected = False
        ParameterCheckBox.Items(3).Selected = False
        ParameterCheckBox.Items(4).Selected = False
        ParameterCheckBox.Items(5).Selected = False
        ParameterCheckBox.Items(6).Selected = False
        ParameterCheckBox.Items(7).Selected = False
        ParameterCheckBox.Items(8).Selected = False
        ParameterCheckBox.Items(9).Selected = False
        ParameterCheckBox.Items(10).Selected = False
        ParameterCheckBox.Items(11).Selected = False
        ParameterCheckBox.Items(12).Selected = False
        ParameterCheckBox.Items(13).Selected = False
        ParameterCheckBox.Items(14).Selected = False
        ParameterCheckBox.Items(15).Selected = False
        ParameterCheckBox.Items(16).Selected = False
        ParameterCheckBox.Items(17).Selected = False
        ParameterCheckBox.Items(18).Selected = False
        ParameterCheckBox.Items(19).Selected = False
        ParameterCheckBox.Items(20).Selected = False
        ParameterCheckBox.Items(21).Selected = False
        ParameterCheckBox.Items(22).Selected = False
        ParameterCheckBox.Items(23).Selected = False
        ReportFileName.Text = ""
        ' Item 0 may carry a stored module name written by Page_Load, so its text and value are
        ' blanked here.
        EAModule.Items(0).Text = ""
        EAModule.Items(0).Value = ""
        DBID.Text = ""
        Yes.Enabled = False
        No.Enabled = False
        DeleteReport.Text = "Delete Report"
        ' Delete stays disabled until a grid row is selected again.
        DeleteReport.Enabled = False
        SaveReport.Text = "Save Report"
        Session.Remove("HighlightedReportID")
        Session.Remove("RecordLockReportID")
        Session.Remove("ReportAdministrationPageIndex")
        Session.Add("ReportAdministrationPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()
PageError:
    End Sub

    ''' <summary>
    ''' Opens the profile page, the same target as ChangeProfile_Click.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Navigation only.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Opens the report viewer without passing any selection through the session.
    ''' </summary>
    Protected Sub Button3_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("ReportViewer.aspx")
    End Sub

    ''' <summary>
    ''' Navigation only; it leaves the selection keys in place for when the user returns.
    ''' </summary>
    Protected Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Response.Redirect("ReportConfiguration.aspx")
    End Sub
End Class
