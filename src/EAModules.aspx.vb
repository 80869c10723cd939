' Lists module records in a paged grid and lets the user create, edit and delete one module record
' at a time, with all data access going through the late-bound "EasyAccess.biz" component.
' Clicking a row's ID stores its key and its row index in session and then redirects back to this
' page. On that fresh, non-postback load, Page_Load reads the record into the form and BindData
' rebuilds and highlights the grid. Saving checks every field, builds "column = 'value'" strings
' and either inserts or updates, depending on whether DBID is empty. Deleting takes two steps,
' Delete then Yes or No. The session keys RecordLockEAModuleID, HighlightedEAModuleID and
' EAModulePageIndex carry the selection and paging between requests, so every reset path must
' remove them together.
Option Strict Off
Option Explicit On

Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Math
Imports Microsoft.VisualBasic
''' <summary>
''' Code-behind for the module settings page; the grid columns are built in code by BindData, not in
''' the markup.
''' </summary>
Public Class EAModules
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents ChangeSettingsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LeadTimeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryAssociationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds a blank item, "Enabled" and "Disabled"; the text of item 0 is overwritten with the
    ''' stored value when a record loads, and blanked again on Clear and after a delete.
    ''' </summary>
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveAssociationType As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAssociationType As System.Web.UI.WebControls.Button
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Key of the record being edited; an empty value makes Save insert a new record instead of
    ''' updating one.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssociationsTypeButton As System.Web.UI.WebControls.Button
    Protected WithEvents StatusButton As System.Web.UI.WebControls.Button
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ModuleName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Same three-item pattern as Status, including the reuse of item 0 to show the stored value.
    ''' </summary>
    Protected WithEvents RecordLocking As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Receives client-side vbscript MsgBox blocks; setting its text is how validation messages
    ''' reach the user.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents EAModuleIDColumn As System.Web.UI.WebControls.TextBox
    Protected WithEvents EAModuleIDColumnLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents RecordLockErrorMessage As System.Web.UI.WebControls.TextBox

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
    ''' Runs on every request and rebinds the grid each time, because the grid's columns exist only
    ''' after BindData adds them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' Errors are swallowed only when the Tracing session value is exactly "False"; in any
            ' other case they propagate so they can be seen.
            On Error GoTo ErrorHandler
        End If
        ' The referrer is stored only on the first request, so postbacks do not replace it with
        ' this page.
        ' A visit referred by this page itself keeps the earlier target.
        If Not Page.IsPostBack Then
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                ' Clearing LastPage first means a request with no referrer leaves GoBack with
                ' nowhere to go.
                Session.Remove("LastPage")
                If Not IsNothing(Request.UrlReferrer) Then Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If
        Dim rs As New ADODB.Recordset
        Dim bizEasyAccess As Object
        Dim theSQLString As String
        ' The items are added only when the list is empty, since on postbacks view state has
        ' already restored them, and adding them again would duplicate them.
        If Status.Items.Count < 1 Then

            Status.Items.Add(" ")
            Status.Items.Add("Enabled")
            Status.Items.Add("Disabled")
        End If
        If RecordLocking.Items.Count < 1 Then

            RecordLocking.Items.Add(" ")
            RecordLocking.Items.Add("Enabled")
            RecordLocking.Items.Add("Disabled")

        End If
        ' Runs only on a fresh request, which is the redirect made by DataGrid1_Click; postbacks
        ' skip it so the user's unsaved edits are not overwritten. The stored key is concatenated
        ' straight into the filter, giving "EAModuleID = 12" for key 12.
        If Not IsNothing(Session("RecordLockEAModuleID")) And Not Page.IsPostBack Then
            theSQLString = "EAModuleID = " & Session("RecordLockEAModuleID")
            bizEasyAccess = CreateObject("EasyAccess.biz")
            rs = bizEasyAccess.EAGet("EAModule", "*", theSQLString, 200, "EAModuleID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                DBID.Text = rs.Fields("EAModuleID").Value
                If Not IsDBNull(rs.Fields("EAModule").Value) Then ModuleName.Text = rs.Fields("EAModule").Value
                If Not IsDBNull(rs.Fields("EAModuleDescription").Value) Then Description.Text = rs.Fields("EAModuleDescription").Value
                ' The stored value becomes the text of item 0, which is then selected; Save reads
                ' SelectedItem.Text, so the value round-trips even if it matches neither "Enabled"
                ' nor "Disabled".
                If Not IsDBNull(rs.Fields("Recordlocking").Value) Then RecordLocking.Items(0).Text = rs.Fields("Recordlocking").Value : RecordLocking.SelectedIndex = 0
                If Not IsDBNull(rs.Fields("StatusTransition").Value) Then Status.Items(0).Text = rs.Fields("StatusTransition").Value : Status.SelectedIndex = 0
                If Not IsDBNull(rs.Fields("EAModuleIDColumn").Value) Then EAModuleIDColumn.Text = rs.Fields("EAModuleIDColumn").Value
                If Not IsDBNull(rs.Fields("RecordlockMessage").Value) Then RecordLockErrorMessage.Text = rs.Fields("RecordlockMessage").Value

            End If
            rs.Close()
            bizEasyAccess = Nothing
            ' Only the caption changes; the choice between insert and update still rests on DBID.
            SaveAssociationType.Text = "Modify EAModule"
        End If
        ' The page index is restored before BindData so that the grid binds the same page the user
        ' was viewing.
        If Not IsNothing(Session("EAModulePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("EAModulePageIndex")
        End If
        BindData()
        ' The stored value is a row index within the current page, not a record key; for example,
        ' clicking the third row stores 2. Paging removes it, so it is only applied to the page it
        ' was chosen on.
        If Not IsNothing(Session("HighlightedEAModuleID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedEAModuleID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If
' The handler label does nothing, so an error caught here ends the load quietly, possibly with the
' form only partly filled.
ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ErrorHandler
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets a one-off flag for Search.aspx to act on; the Remove before Add replaces any value left
    ''' from an earlier click.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same flag pattern as LinkButton2_Click, under a different session key.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Flags the incident page to open a blank incident, using the same flag pattern.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' Does nothing when Page_Load found no outside referrer.
        If Not IsNothing(Session("LastPage")) Then Response.Redirect(Session("LastPage"))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Abandoning the session drops every key this page relies on, including the selection and
        ' the paging state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old index by the time this runs, so BindData
    ''' is called again here with the new one.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("EAModulePageIndex")
        ' Stored so that later requests, such as the redirect after a row click, reopen this same
        ' page.
        Session.Add("EAModulePageIndex", DataGrid1.CurrentPageIndex)
        ' Dropped because the stored row index belongs to the page being left.
        Session.Remove("HighlightedEAModuleID")
        BindData()
    End Sub

    ''' <summary>
    ''' Acts only on the ID button column, whose command name is set in BindData; other item
    ''' commands are ignored.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim z As String
        If e.CommandName = "AssociationTypeID_Click" Then

            ' The grid's data key for the clicked row is the record key, which is later
            ' concatenated into the filter used by Page_Load.
            z = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockEAModuleID")
            Session.Add("RecordLockEAModuleID", z)
            Session.Remove("HighlightedEAModuleID")
            Session.Add("HighlightedEAModuleID", e.Item.ItemIndex)
            ' Redirecting makes the next request a non-postback, which is the only case in which
            ' Page_Load loads the record into the form.
            Response.Redirect("EAModules.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Fetches up to 1000 rows ordered by module name, copies the ADO recordset into a DataSet,
    ''' rebuilds all the grid columns and binds them, then sets the paging and count labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim rs As New ADODB.Recordset
        Dim bizEasyAccess As Object
        Dim theCount As Object
        Dim DataAdapter As OleDb.OleDbDataAdapter
        Dim ResultsDataSet As DataSet
        bizEasyAccess = CreateObject("EasyAccess.biz")
        rs = bizEasyAccess.EAGet("EAModule", "*", "1=1", 1000, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The count is read before Fill copies the rows, and it is shown as the "of N" total in
        ' the label.
        theCount = rs.RecordCount
        DataAdapter = New OleDb.OleDbDataAdapter
        ResultsDataSet = New DataSet
        ' The OleDb adapter can fill a DataSet directly from an ADODB recordset, which here
        ' becomes the "Results" table.
        DataAdapter.Fill(ResultsDataSet, rs, "Results")
        ' Columns are cleared first because this method runs several times per request in some
        ' paths, and each run would otherwise add a second set of columns.
        DataGrid1.Columns.Clear()

        Dim EditColumn As system.web.UI.WebControls.ButtonColumn _
                       = New system.web.UI.WebControls.ButtonColumn()

        EditColumn.HeaderText = "ID"
        EditColumn.DataTextField = "EAModuleID"
        ' This command name is the one DataGrid1_Click tests for.
        EditColumn.CommandName = "AssociationTypeID_Click"
        EditColumn.ItemStyle.ForeColor = System.Drawing.color.Blue()
        DataGrid1.Columns.Add(EditColumn)

        Dim DescriptionColumn As system.web.UI.WebControls.BoundColumn _
                       = New system.web.UI.WebControls.BoundColumn()

        DescriptionColumn.HeaderText = "Description"
        DescriptionColumn.DataField = "EAModuleDescription"
        DataGrid1.Columns.Add(DescriptionColumn)
        Dim StatusColumn As system.web.UI.WebControls.BoundColumn _
                               = New system.web.UI.WebControls.BoundColumn()

        StatusColumn.HeaderText = "Status"
        StatusColumn.DataField = "Status"
        DataGrid1.Columns.Add(StatusColumn)
        Dim RecordlockingColumn As system.web.UI.WebControls.BoundColumn _
       = New system.web.UI.WebControls.BoundColumn()

        RecordlockingColumn.HeaderText = "Recordlocking"
        RecordlockingColumn.DataField = "Recordlocking"
        DataGrid1.Columns.Add(RecordlockingColumn)
        Dim RecordlockMessageColumn As system.web.UI.WebControls.BoundColumn _
        = New system.web.UI.WebControls.BoundColumn()

        RecordlockMessageColumn.HeaderText = "RecordlockMessage"
        RecordlockMessageColumn.DataField = "RecordlockMessage"
        DataGrid1.Columns.Add(RecordlockMessageColumn)
        Dim ModuleIDColumnColumn As system.web.UI.WebControls.BoundColumn _
= New system.web.UI.WebControls.BoundColumn()

        ModuleIDColumnColumn.HeaderText = "Module ID Column"
        ModuleIDColumnColumn.DataField = "EAModuleIDColumn"
        DataGrid1.Columns.Add(ModuleIDColumnColumn)
        Dim StatusTransitionColumn As system.web.UI.WebControls.BoundColumn _
       = New system.web.UI.WebControls.BoundColumn()

        StatusTransitionColumn.HeaderText = "StatusTransition"
        StatusTransitionColumn.DataField = "StatusTransition"
        DataGrid1.Columns.Add(StatusTransitionColumn)

        DataGrid1.DataSource = ResultsDataSet.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' An empty result hides the grid and shows a message, unless the session's search
            ' criteria begin with "1=2", in which case the label is left blank.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Module Settings found."
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim NumFoundFrom As Integer
            Dim NumFoundTo As Integer
            ' Assumes 20 rows per page. For example, page index 2 gives (3*20)-19 = 41, and with 7
            ' rows shown, NumFoundTo is 41+7-1 = 47, so the label reads "Displaying 41-47 of N".
            NumFoundFrom = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            NumFoundTo = NumFoundFrom + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & NumFoundFrom & "-" & NumFoundTo & " of " & theCount & " Module Settings Found"
            Numfoundlabel.ForeColor = drawing.color.White
        End If
        DataAdapter.Dispose()
        bizEasyAccess = Nothing

ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Sends the user to whatever console page the session holds.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Returns the form to new-record mode, with the same reset steps that Yes_Click performs after
    ''' a delete, so the two must be kept in step.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        ModuleName.Text = ""
        Description.Text = ""
        Status.SelectedIndex = 0
        ' Blanks the text of item 0, removing the stored value that Page_Load copied into it.
        Status.SelectedItem.Text = ""
        RecordLocking.SelectedIndex = 0
        RecordLocking.SelectedItem.Text = ""
        DBID.Text = ""
        RecordLockErrorMessage.Text = ""
        EAModuleIDColumn.Text = ""
        Session.Remove("HighlightedEAModuleID")
        ' Removing the selection keys stops the next fresh load from refilling the form or
        ' highlighting a row.
        Session.Remove("RecordLockEAModuleID")
        Session.Remove("EAModulePageIndex")
        SaveAssociationType.Text = "Save EAModule"
        DeleteAssociationType.Text = "Delete EAModule"
        Yes.Enabled = False
        No.Enabled = False
        BindData()
    End Sub

    ''' <summary>
    ''' Validation stops at the first empty field and shows one message for it; only when every
    ''' field has a value are the assignment strings built and sent.
    ''' </summary>
    Private Sub SaveAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAssociationType.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Len(Trim(ModuleName.Text)) = 0 Then
            ' The session's MsgBoxTitle is inserted into the script as the message box title.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please enter the Module Name. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Len(Trim(Description.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please enter the Module Description. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Len(Trim(EAModuleIDColumn.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please enter the Module Primary Key Column."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' SelectedItem can be Nothing when no item is selected, and the blank item 0 is treated
        ' the same as no choice.
        If IsNothing(Status.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please select if this Module uses Status Transitions."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please select if this Module uses Status Transitions."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If IsNothing(RecordLocking.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please select if this Module uses Record Locking."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(RecordLocking.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please select if this Module uses Record Locking."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Len(Trim(RecordLockErrorMessage.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please enter the Record Locking Error Message."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The array has 256 slots, 0 through 255, of which six or seven are filled here. Single
        ' quotes are doubled in each value, so "it's" is sent as 'it''s'.
        Dim FieldsArray(255)
        FieldsArray(0) = "EAModule = '" & Replace(ModuleName.Text, "'", "''") & "'"
        FieldsArray(1) = "EAModuleDescription = '" & Replace(Description.Text, "'", "''") & "'"
        FieldsArray(2) = "RecordLocking = '" & Replace(RecordLocking.SelectedItem.Text, "'", "''") & "'"
        FieldsArray(3) = "StatusTransition = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        FieldsArray(4) = "RecordlockMessage = '" & Replace(RecordLockErrorMessage.Text, "'", "''") & "'"
        FieldsArray(5) = "EAModuleIDColumn = '" & Replace(EAModuleIDColumn.Text, "'", "''") & "'"

        Dim theresult As Object
        Dim bizEasyAccess As Object
        bizEasyAccess = CreateObject("EasyAccess.biz")
        ' A new record is always saved with Status 'Non-Licensed'. The value EASave returns goes
        ' into DBID, so the next Save on this form updates that record instead of inserting
        ' another.
        If Trim(DBID.Text) = "" Then
            FieldsArray(6) = "Status = 'Non-Licensed'"
            theresult = bizEasyAccess.EASave("EAModule", "EAModuleID", FieldsArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = theresult
        Else
            Dim RecordIDValue As Object
            RecordIDValue = DBID.Text
            Dim LoginID As String
            LoginID = Session("LoginID")
            ' Val turns the key text into a number for the filter: "12" gives 12, and text with no
            ' leading digits gives 0.
            theresult = bizEasyAccess.EAupdate(RecordIDValue, "EAModule", "EAModuleID = " & Val(RecordIDValue), LoginID, FieldsArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        bizEasyAccess = Nothing

        ' Rebinding shows the saved values in the grid straight away.
        BindData()
        SaveAssociationType.Text = "Modify EAModule"
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The first step of a delete only asks for confirmation; no data changes until Yes is clicked.
    ''' </summary>
    Private Sub DeleteAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociationType.Click
        If Trim(DBID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please select an EAModule to delete."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAssociationType.Text = "Are You Sure?"
        ' The Delete button stays disabled until No is clicked.
        DeleteAssociationType.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    ''' <summary>
    ''' The delete uses the same Val-built filter as an update. Afterwards, the form and the session
    ''' keys are reset exactly as Clear_Click resets them.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim theresult As Object
        Dim bizEasyAccess As Object
        bizEasyAccess = CreateObject("EasyAccess.biz")
        theresult = bizEasyAccess.EADelete("EAModule", "EAModuleID = " & Val(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizEasyAccess = Nothing
        ModuleName.Text = ""
        Description.Text = ""
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = ""
        RecordLocking.SelectedIndex = 0
        RecordLocking.SelectedItem.Text = ""
        RecordLockErrorMessage.Text = ""
        EAModuleIDColumn.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedEAModuleID")
        Session.Remove("RecordLockEAModuleID")
        Session.Remove("EAModulePageIndex")
        SaveAssociationType.Text = "Save EAModule"
        DeleteAssociationType.Text = "Delete EAModule"
        Yes.Enabled = False
        No.Enabled = False
        BindData()
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the pending delete and leaves the record and the form unchanged.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociationType.Text = "Delete EAModule"
        DeleteAssociationType.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    Private Sub StatusButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusButton.Click
        ' Opens the status maintenance page.
        Response.Redirect("Status.aspx")
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        ' Returns to the administrator console.
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Opens the help console.
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
