''' <summary>
''' Maintains the pre-defined attribute records of one module through a form above a paged grid,
''' with every read and write going through a late-bound COM object made by CreateObject. Page_Load
''' puts the record picked in the grid into the form, restores the grid page and row highlight, then
''' calls BindData to refill the grid. Grid clicks, paging, save, clear and delete change shared
''' session keys, and several then redirect back here so the next first load picks up the new state.
''' The keys are RecordLockPreDefinedAttributeID (chosen ID), HighlightedPreDefinedAttributeID (row
''' index on the current page) and PreDefinedAttributePageIndex. Deleting takes two steps:
''' DeleteRisk asks for confirmation, then Yes completes it or No cancels it.
''' </summary>
Public Class PreDefinedAttribute
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String
        Dim EAObj As Object
        Dim PreDefinedAttributeID

        ' Errors are trapped only when the Tracing session value is exactly "False". Any other
        ' value lets exceptions surface. When trapped, the handler at PageError just ends the load
        ' silently.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Contact logins may not use this page and are sent back to the console page stored in the
        ' session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' The referrer is recorded only on the first load. Later postbacks would otherwise
        ' overwrite it with this page's own address.
        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' Labels are translated only on the first load because the controls keep their text across
        ' postbacks.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        Dim sqlrs As New ADODB.Recordset

        ' The list keeps its items across postbacks, so they are added only while it is empty. The
        ' blank entry is what the save check rejects as "no module selected".
        If Modules.Items.Count < 1 Then
            Modules.Items.Add("Asset")
            Modules.Items.Add(" ")
        End If

        PreDefinedAttributeID = Session("RecordLockPreDefinedAttributeID")
        ' A record is loaded into the form only on a first load with a stored ID. In practice that
        ' is the redirect made by DataGrid1_Click or a return visit. On postbacks the form keeps
        ' what the user typed.
        If Not PreDefinedAttributeID Is Nothing And Page.IsPostBack = False Then
            strSQL = "PreDefinedAttributeID = '" & PreDefinedAttributeID & "'"
            EAObj = CreateObject("EasyAccess.biz")
            With EAObj
                sqlrs = .EAGet("PreDefinedAttribute", "*", strSQL, 200, "PreDefinedAttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            ' Each column is copied only when it is not DBNull, so a null column leaves that field
            ' as it was.
            If Not sqlrs.eof Then
                If Not IsDBNull(sqlrs.fields("AttributeName").value) Then AttributeName.Text = sqlrs.fields("AttributeName").value
                If Not IsDBNull(sqlrs.fields("AttributeValue").value) Then AttributeValue.Text = sqlrs.fields("AttributeValue").value
                If Not IsDBNull(sqlrs.fields("EAModule").value) Then
                    ' The stored module is shown by selecting the first item and overwriting its
                    ' text, not by finding a matching item.
                    Modules.SelectedIndex = 0
                    Modules.SelectedItem.Text = sqlrs.fields("EAModule").value
                End If
                If Not IsDBNull(sqlrs.fields("PreDefinedAttributeID").value) Then DBID.Text = sqlrs.fields("PreDefinedAttributeID").value
            End If
            sqlrs.Close()
            EAObj = Nothing
        End If

        ' The saved page index is restored before BindData so the grid binds to the same page the
        ' user last viewed.
        If Not IsNothing(Session("PreDefinedAttributePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("PreDefinedAttributePageIndex")
        End If

        BindData()

        ' The highlight is applied after BindData because SelectedItem only exists once the grid
        ' has rows. The stored value is a row index on the current page, not a record ID. A
        ' highlighted row switches the save button to its Modify label and enables delete.
        If Not IsNothing(Session("HighlightedPreDefinedAttributeID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedPreDefinedAttributeID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeleteRisk.Enabled = True
            SaveRisk.Text = Application.Item(Session("Language") & " Modify")
        Else
            DeleteRisk.Enabled = False
            SaveRisk.Text = Application.Item(Session("Language") & " Save")
        End If
        Exit Sub

PageError:
    End Sub
    ''' <summary>
    ''' Each caption is looked up in application state under the key "&lt;Language&gt;
    ''' &lt;phrase&gt;". For example, a French session reads "French Save".
    ''' </summary>
    Private Sub Translate()
        ChangeSettingsLabel.Text = Application.Item(Session("Language") & " Pre-Defined Attribute")
        PreDefinedApprovalsButton.Text = Application.Item(Session("Language") & " Pre-Defined Approvals")
        PreDefinedTasks.Text = Application.Item(Session("Language") & " Pre-Defined Tasks")
        Email.Text = Application.Item(Session("Language") & " Pre-Defined Time Codes")
        RiskLevelButton.Text = Application.Item(Session("Language") & " Pre-Defined Risk Levels")
        Label1.Text = Application.Item(Session("Language") & " DBID")
        SaveRisk.Text = Application.Item(Session("Language") & " Save")
        ClearRisk.Text = Application.Item(Session("Language") & " Clear")
        DeleteRisk.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AdministratorConsole.Text = Application.Item(Session("Language") & " Administrator Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        PreDefinedAttributebutton.Text = Application.Item(Session("Language") & " Pre-Defined Attribute")
    End Sub
    ''' <summary>
    ''' Response.Redirect ends the request with an exception, and On Error traps it here so it is
    ''' not reported.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo PageError
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
PageError:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
PageError:
    End Sub

    Private Sub PreDefinedApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedApprovalsButton.Click
        Response.Redirect("PreDefinedApprovals.aspx")
    End Sub

    Private Sub PreDefinedTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedTasks.Click
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    ''' <summary>
    ''' The highlight is cleared on a page change because its row index would point at a different
    ''' record on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("PreDefinedAttributePageIndex")
        Session.Add("PreDefinedAttributePageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedPreDefinedAttributeID")
        BindData()
    End Sub
    ''' <summary>
    ''' Reacts only to the command name that BindData gives the ID button column. The row's key is
    ''' kept as the record to edit and its index as the row to highlight. The redirect gives a fresh
    ''' first load, so Page_Load fills the form from the stored ID.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim PreDefinedAttributeID As String

        If e.CommandName = "PreDefinedAttributeID_Click" Then
            PreDefinedAttributeID = CType(Me.DataGrid1.DataKeys(CInt(e.Item.ItemIndex)), String)
            Session.Remove("RecordLockPreDefinedAttributeID")
            Session.Add("RecordLockPreDefinedAttributeID", PreDefinedAttributeID)
            Session.Remove("HighlightedPreDefinedAttributeID")
            Session.Add("HighlightedPreDefinedAttributeID", e.Item.ItemIndex)
            Response.Redirect("PreDefinedAttribute.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the records of the selected module. The query returns at most 1000
    ''' rows, newest ID first, and single quotes in the module text are doubled. The ADO recordset
    ''' is copied into a DataSet table so the grid can bind to it. Columns are cleared and re-added
    ''' on every call, so repeated calls never duplicate them.
    ''' </summary>
    Public Sub BindData()
        Dim EAObj As Object
        Dim RecordCount
        Dim adapter As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim EAIDcolumn As System.Web.UI.WebControls.ButtonColumn
        Dim NameColumn As System.Web.UI.WebControls.BoundColumn
        Dim PositionColumn As System.Web.UI.WebControls.BoundColumn
        Dim displaystart As Integer
        Dim displayend As Integer

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Dim sqlrs As New ADODB.Recordset

        ' With no selected module there is nothing to filter on, so the grid is left as it is.
        If IsNothing(Modules.SelectedItem) Then
            Exit Sub
        End If

        EAObj = CreateObject("EasyAccess.biz")
        With EAObj
            sqlrs = .EAGet("PreDefinedAttribute", "*", "EAModule='" & Replace(Modules.SelectedItem.Text, "'", "''") & "'", 1000, "PreDefinedAttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        RecordCount = sqlrs.RecordCount

        adapter = New OleDb.OleDbDataAdapter
        ds = New DataSet
        adapter.Fill(ds, sqlrs, "Results")

        Me.DataGrid1.Columns.Clear()
        EAIDcolumn = New System.Web.UI.WebControls.ButtonColumn
        EAIDcolumn.HeaderText = Application.Item(Session("Language") & " ID")
        EAIDcolumn.DataTextField = "PreDefinedAttributeID"
        EAIDcolumn.CommandName = "PreDefinedAttributeID_Click"
        EAIDcolumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Me.DataGrid1.Columns.Add(EAIDcolumn)

        NameColumn = New System.Web.UI.WebControls.BoundColumn
        NameColumn.HeaderText = "Security Routing"
        NameColumn.DataField = "AttributeName"
        Me.DataGrid1.Columns.Add(NameColumn)

        PositionColumn = New System.Web.UI.WebControls.BoundColumn
        PositionColumn.HeaderText = "Security Group"
        PositionColumn.DataField = "AttributeValue"
        Me.DataGrid1.Columns.Add(PositionColumn)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows the grid and page label are hidden. The "not found" text is suppressed when
        ' gbl_SearchCriteriaString starts with "1=2".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Pre-Defined Attributes found for this Module."
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The row range assumes 10 rows per page. For example, page index 2 gives (3*10)-9 =
            ' 21, and 7 rows on that page give the range 21-27.
            displaystart = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            displayend = displaystart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & displaystart & "-" & displayend & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        adapter.Dispose()
        EAObj = Nothing
        Exit Sub

PageError:
        Exit Sub
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    ''' <summary>
    ''' Runs as the confirmation after DeleteRisk_Click. The delete matches both the selected module
    ''' and the locked ID, then paging, selection and form are reset before redirecting for a clean
    ''' first load.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim DBIDvalue
        Dim criteria As String
        Dim EAObj As Object

        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' A row must be highlighted first. Without one, a VBScript message box is written into the
        ' error label and nothing is deleted.
        If IsNothing(Session("HighlightedPreDefinedAttributeID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select a Pre-Defined Security Routing to delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If

        criteria = "EAModule='" & Replace(Modules.SelectedItem.Text, "'", "''") & "' and PreDefinedAttributeID = " & Session("RecordLockPreDefinedAttributeID")
        EAObj = CreateObject("EasyAccess.biz")
        With EAObj
            DBIDvalue = .EADelete("PreDefinedAttribute", criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        EAObj = Nothing
        Session.Remove("PreDefinedAttributePageIndex")
        Session.Add("PreDefinedAttributePageIndex", 0)
        Session.Remove("RecordLockPreDefinedAttributeID")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedPreDefinedAttributeID")

        DBID.Text = ""
        Modules.SelectedIndex = 0
        Modules.SelectedItem.Text = ""
        Attribute.Text = ""
        AttributeValue.Text = ""

        DeleteRisk.Enabled = False
        DeleteRisk.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
        Response.Redirect("PreDefinedAttribute.aspx")
        Exit Sub
PageError:
        ' Response.Redirect raises ThreadAbortException, which must not be shown as an error. For
        ' real errors, No_Click restores the delete button before the message is shown. Quotes in
        ' the message are doubled and line breaks become spaces so the VBScript string stays
        ' valid.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            No_Click(sender, e)
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbExclamation, """ & Session("MsgBoxTitle") & """</" & "script>"
        End If
    End Sub

    ''' <summary>
    ''' Puts the form back into new-record state. An empty DBID makes the next save insert rather
    ''' than update. Afterwards the grid rebinds at page 0 with no highlight.
    ''' </summary>
    Private Sub ClearRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearRisk.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        AttributeName.Text = ""
        AttributeValue.Text = ""
        DBID.Text = ""
        DeleteRisk.Text = Application.Item(Session("Language") & " Delete")
        DeleteRisk.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        SaveRisk.Text = Application.Item(Session("Language") & " Save")
        Session.Remove("PreDefinedAttributePageIndex")
        Session.Add("PreDefinedAttributePageIndex", 0)
        Session.Remove("RecordLockPreDefinedAttributeID")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedPreDefinedAttributeID")
        BindData()
        Exit Sub
PageError:
    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the delete button's normal label and hiding the
    ''' confirm choice.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteRisk.Text = Application.Item(Session("Language") & " Delete")
        DeleteRisk.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' First step of deleting: the button turns into an "Are you sure?" prompt and Yes/No become
    ''' active.
    ''' </summary>
    Private Sub DeleteRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRisk.Click
        DeleteRisk.Enabled = False
        DeleteRisk.Text = Application.Item(Session("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks module, attribute and value in that order. The first missing one gets a message and
    ''' focus.
    ''' </summary>
    Private Sub SaveRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveRisk.Click
        Dim AllowUpdates(255)
        Dim DBIDvalue
        Dim UserLoginID As String
        Dim returnval
        Dim EAObj As Object

        If Session("Tracing") = "False" Then On Error GoTo PageError

        If IsNothing(Modules.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select the EAModule this Attribute is for."", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            SetFocus(Modules)
            Exit Sub
        End If

        If Trim(Modules.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select the EAModule this Attribute is for."", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            SetFocus(Modules)
            Exit Sub
        End If

        If Trim(AttributeName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please enter the Attribute. "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            SetFocus(AttributeName)
            Exit Sub
        End If

        If Trim(AttributeValue.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Please enter the Attribute Value. "", vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            SetFocus(AttributeValue)
            Exit Sub
        End If

        ' Each update is sent as a "Column = 'value'" string with single quotes doubled. The array
        ' has 256 slots, but only the first three are filled.
        AllowUpdates(0) = "AttributeName = '" & Replace(AttributeName.Text, "'", "''") & "'"
        If Not IsNothing(AttributeValue) Then AllowUpdates(1) = "AttributeValue = '" & Replace(AttributeValue.Text, "'", "''") & "'" Else AllowUpdates(1) = "AttributeValue = '''"
        AllowUpdates(2) = "EAModule = '" & Replace(Modules.SelectedItem.Text, "'", "''") & "'"

        EAObj = CreateObject("EasyAccess.biz")
        ' An empty DBID means a new record. The ID returned by EASave is stored in DBID, so a
        ' later save of the same form updates that record instead of inserting again.
        If DBID.Text = "" Then
            With EAObj
                returnval = .EASave("PreDefinedAttribute", "PreDefinedAttributeID", AllowUpdates, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            DBID.Text = returnval
        Else
            DBIDvalue = DBID.Text
            UserLoginID = Session("LoginID")
            With EAObj
                ' Val turns the DBID text into a number for the criteria. For example, "12" gives
                ' 12 and text with no leading digits gives 0.
                returnval = .EAUpdate(DBIDvalue, "PreDefinedAttribute", "EAModule='" & Replace(Modules.SelectedItem.Text, "'", "''") & "' and PreDefinedAttributeID = " & Val(DBIDvalue), UserLoginID, AllowUpdates, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
        End If
        EAObj = Nothing

        ' The grid is rebound so the saved record appears, and the buttons switch to edit mode.
        BindData()
        SaveRisk.Text = Application.Item(Session("Language") & " Modify")
        DeleteRisk.Enabled = True
        Exit Sub
PageError:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbExclamation, """ & Session("MsgBoxTitle") & """</" & "script>"
    End Sub

    ''' <summary>
    ''' Adds a startup script that focuses the control by its client ID. Scripts registered under
    ''' the same key are added only once, so only the first focus request in a response takes
    ''' effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim focusScript As String = "<script language='javascript'>" & "document.getElementById('" + ctrl.ClientID + "').focus();" & "</script>"

        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub RiskLevelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RiskLevelButton.Click
        Response.Redirect("PreDefinedRiskLevel.aspx")
    End Sub

End Class
