' Maintains Status records: it lists every row of the Status table in a paged grid, loads a chosen
' row into edit fields, and saves, updates or deletes it through a late-bound "EasyAccess.biz"
' object. Requests are linked through Session keys. Clicking an ID stores the row's key in
' RecordLockStatusID and its grid position in HighlightedStatusID, then redirects here so
' Page_Load fills the form and highlights the row. StatusPageIndex keeps the grid page between
' requests. Deleting takes two clicks, Delete then Yes, and each change ends by calling BindData
' to refresh the grid.
Imports System.Web.UI.WebControls

Public Class Status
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisLoadProcedure
        End If

        ' Contact logins may not use this page and are sent back to their console.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not Page.IsPostBack Then
            ' LastPage is reset only on a first request coming from another page (the path is
            ' compared without regard to case). The redirect back to Status.aspx after a grid
            ' click therefore keeps the original return target for GoBack.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                If Not IsNothing(Request.UrlReferrer) Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        Dim EAObj
        Dim EARecordSet As New ADODB.Recordset
        Dim RecID As String

        'Bind the dropdowns.
        'EAModule dropdown.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")

            EAObj = CreateObject("EasyAccess.biz")

            ' Only modules whose Status is 'Licensed' are offered, sorted ascending. The session
            ' login values go with every EAGet, EASave, EAupdate and EADelete call on this page.
            EARecordSet = EAObj.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 1000, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' MoveFirst is skipped on an empty result, so the loop simply adds nothing.
            If Not EARecordSet.EOF Then EARecordSet.MoveFirst()
            While Not EARecordSet.EOF
                EAModule.Items.Add(EARecordSet.Fields("EAModule").Value)
                EARecordSet.MoveNext()
            End While
            EARecordSet.Close()

            EAObj = Nothing
        End If

        ' This runs only on the fresh GET that follows the redirect in DataGrid1_Click. Later
        ' postbacks keep whatever the user has typed.
        If Not IsNothing(Session("RecordLockStatusID")) And Not Page.IsPostBack Then

            RecID = "StatusID = " & Session("RecordLockStatusID")

            EAObj = CreateObject("EasyAccess.biz")
            EARecordSet = EAObj.EAGet("Status", "*", RecID, 200000, "StatusID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not EARecordSet.EOF Then

                DBID.Text = EARecordSet.Fields("StatusID").Value

                If Not IsDBNull(EARecordSet.Fields("Status").Value) Then StatusField.Text = EARecordSet.Fields("Status").Value
                If Not IsDBNull(EARecordSet.Fields("StatusValue").Value) Then StatusValue.Text = EARecordSet.Fields("StatusValue").Value
                If Not IsDBNull(EARecordSet.Fields("EAModule").Value) Then
                    ' The record's module is written into the blank item 0 and selected, rather
                    ' than searching the list for a match. After loading a record with module X,
                    ' item 0 reads X. Clear_Click and Yes_Click set it back to "".
                    EAModule.Items.Item(0).Text = EARecordSet.Fields("EAModule").Value
                    EAModule.SelectedIndex = 0
                End If

            End If

            EARecordSet.Close()
            EAObj = Nothing
            ' The button label shows that the next save will update the loaded record, not insert
            ' a new one.
            Save.Text = "Modify Status"

        End If

        'Paginate.
        If Not IsNothing(Session("StatusPageIndex")) Then
            ' The page index must be restored before BindData, because binding renders whichever
            ' page CurrentPageIndex names.
            DataGrid1.CurrentPageIndex = Session("StatusPageIndex")
        End If

        'Bind the DataGrid.
        Call BindData()

        ' HighlightedStatusID is a row position within the current page, not a StatusID. It is
        ' applied after binding so that SelectedItem exists.
        If Not IsNothing(Session("HighlightedStatusID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedStatusID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

EndThisLoadProcedure:

    End Sub

    ''' <summary>
    ''' Any error is caught and ignored here only when Tracing is "False".
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisClickProcedure
        End If

        Response.Redirect("ChangePassword.aspx")

EndThisClickProcedure:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        'This subroutine redirects to Search.aspx automatically redirecting
        'to the Query page for that specific AssociationID.

        Session.Remove("OpenIncidentRedirect")
        ' Removing and then adding replaces any earlier flag. Search.aspx reads the flag after the
        ' redirect.
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")

    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        'This subroutine redirects to Search.aspx automatically redirecting
        'to the Query page for that specific AssociationID.

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        'This sub is for the new addition of a Start New Incident to skip to the
        'Incident.aspx with a blank form for the type to fill in the form.

        Session.Remove("StartNewIncident")
        ' The flag tells Incident.aspx to open with a blank form.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        'ChangeProfile Link
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' When no LastPage was recorded, the click does nothing.
        If IsNothing(Session("LastPage")) = False Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisClickProcedure
        End If

        'The subroutine logsout the User when they press the Logout button. It does
        'so by abandoning the Session and redirecting the User back to the login page.

        Session.Abandon()
        Response.Redirect("Login.aspx")

EndThisClickProcedure:

    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The page is saved so that the Page_Load of the next request reopens the same page.
        Session.Remove("StatusPageIndex")
        Session.Add("StatusPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight is cleared because its row position belonged to the previous page.
        Session.Remove("HighlightedStatusID")

        Call BindData()

    End Sub
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        ' Only the ID_Click command is handled. It comes from the button column that BindData
        ' builds.
        If e.CommandName = "ID_Click" Then

            'Figure out the StatusID
            Dim CloseID As String
            ' DataKeys holds one key per row on the current page, indexed by the row's position on
            ' that page.
            CloseID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            Session.Remove("RecordLockStatusID")
            Session.Add("RecordLockStatusID", CloseID)
            Session.Remove("HighlightedStatusID")
            Session.Add("HighlightedStatusID", e.Item.ItemIndex)
            ' Redirecting, rather than filling the form here, makes Page_Load run as a
            ' non-postback request, which is the only case where it loads RecordLockStatusID.
            Response.Redirect("Status.aspx")

        End If

    End Sub

    Public Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisClickProcedure
        End If

        Dim EARecordSet As New ADODB.Recordset
        Dim myItemCount
        Dim RecPerPage As Integer
        Dim dr As OleDb.OleDbDataAdapter
        Dim dt As DataSet

        Dim eaobj
        eaobj = CreateObject("EasyAccess.biz")
        ' The filter "1=1" selects all rows, ordered by module and then by status.
        EARecordSet = eaobj.EAGet("Status", "*", "1=1", 100000, "EAModule, Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The total count is taken from the recordset before it is copied, for the "of N" part of
        ' the label.
        myItemCount = EARecordSet.RecordCount

        dr = New OleDb.OleDbDataAdapter
        dt = New DataSet
        ' The ADO recordset is copied into a DataTable named "Results", which the grid can bind
        ' to.
        dr.Fill(dt, EARecordSet, "Results")

        ' The columns are rebuilt on every call. Clearing them first keeps a second BindData in
        ' the same request (for example Page_Load followed by Save_Click) from doubling them.
        DataGrid1.Columns.Clear()

        ' Clicking a button column raises a grid command named ID_Click, which is handled by
        ' DataGrid1_Click.
        Dim Col1 As New ButtonColumn
        With Col1

            .HeaderText = "ID"
            .DataTextField = "StatusID"
            .CommandName = "ID_Click"
            .ItemStyle.ForeColor = System.Drawing.Color.Blue

        End With
        DataGrid1.Columns.Add(Col1)

        Dim ColName As New BoundColumn
        With ColName
            .HeaderText = "Status"
            .DataField = "Status"
        End With
        DataGrid1.Columns.Add(ColName)

        Dim Col1b As New BoundColumn
        With Col1b
            .HeaderText = "Status Value"
            .DataField = "StatusValue"
        End With
        DataGrid1.Columns.Add(Col1b)

        Dim ColCase As New BoundColumn
        With ColCase
            .HeaderText = "EAModule"
            .DataField = "EAModule"
        End With
        DataGrid1.Columns.Add(ColCase)

        Dim Col11 As New BoundColumn
        With Col11
            .HeaderText = "Status"
            .DataField = "Status"
        End With
        DataGrid1.Columns.Add(Col11)

        DataGrid1.DataSource = dt.Tables(0)

        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False


            ' An empty result gets no "not found" message when gbl_SearchCriteriaString starts
            ' with "1=2".
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then

                NumFoundLabel.Text = ""

            Else

                NumFoundLabel.Text = "No Status' found."
                NumFoundLabel.ForeColor = System.Drawing.Color.White

            End If

        Else

            ' CurrentPageIndex starts at zero, so 1 is added to show the page number.
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            DataGrid1.Visible = True
            ' The first record number assumes 20 rows per page. For page index 2 it is (3*20)-19 =
            ' 41.
            RecPerPage = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19

            Dim StatusLastRecordInt As Integer
            ' With 7 rows shown on that page, the last number is 41+7-1 = 47, giving "Displaying
            ' 41-47 of 47".
            StatusLastRecordInt = RecPerPage + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & RecPerPage & "-" & StatusLastRecordInt & " of " & myItemCount & " Status' Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If

        dr.Dispose()
        eaobj = Nothing

EndThisClickProcedure:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        ' The form and all three session keys are reset, so the next Page_Load neither reloads a
        ' record nor highlights a row.
        StatusField.Text = ""
        StatusValue.Text = ""
        EAModule.SelectedIndex = 0
        ' This blanks item 0's text, which may still hold a module written there by Page_Load.
        EAModule.SelectedItem.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedStatusID")
        Session.Remove("RecordLockStatusID")
        Session.Remove("StatusPageIndex")
        Save.Text = "Save Status"
        Delete.Text = "Delete Status"
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("StatusPageIndex")
        ' The page index is stored as 0, so the grid stays on the first page on the requests that
        ' follow.
        Session.Add("StatusPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0


        Call BindData()

    End Sub
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisClickProcedure
        End If

        'DELETE the record.  It should already be confirmed above.
        If Not IsNumeric(DBID.Text) Then Exit Sub
        Dim bizObject
        bizObject = CreateObject("EasyAccess.biz")
        Dim myRecordCount
        myRecordCount = bizObject.EADelete("Status", "StatusID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' After the delete the form returns to its empty "new record" state, and the grid goes
        ' back to page one.
        StatusField.Text = ""
        StatusValue.Text = ""
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedStatusID")
        Session.Remove("RecordLockStatusID")
        Session.Remove("StatusPageIndex")
        Save.Text = "Save Status"
        Delete.Text = "Delete Status"
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("StatusPageIndex")
        Session.Add("StatusPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        Call BindData()

EndThisClickProcedure:

    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        ' Cancels the confirmation step and re-enables Delete.
        Delete.Text = "Delete Status"
        Delete.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click

        ' A record must be loaded first. The message is shown by client-side VBScript written into
        ' the response.
        If Trim(DBID.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select a Status to Delete."")</script>")
            Exit Sub
        End If

        ' This is the first of two steps: Delete only arms Yes and No, and Yes_Click performs the
        ' deletion.
        Delete.Text = "Are You Sure?"
        Delete.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    Private Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndThisClickProcedure
        End If

        'Validation
        If Len(Trim(StatusField.Text)) = 0 Then
            ' Each failed check writes a client-side message box and stops before any database
            ' call.
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Status."")</script>")
            Exit Sub
        End If

        If Len(Trim(StatusValue.Text)) = 0 Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Status Value."")</script>")
            Exit Sub
        End If

        If Trim(EAModule.SelectedItem.Text) = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select the EAModule this Association Type is for."")</script>")
            Exit Sub
        End If

        ' The array has 256 slots, but only the first five are filled, each as a "Column =
        ' 'value'" assignment.
        Dim StrArr(255)
        ' Single quotes are doubled for the SQL literal; for example O'Brien becomes 'O''Brien'.
        StrArr(0) = "Status = '" & Replace(StatusField.Text, "'", "''") & "'" 'This is a required Field
        StrArr(1) = "StatusValue = '" & Replace(StatusValue.Text, "'", "''") & "'"
        StrArr(2) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'" 'This is a required Field
        StrArr(3) = "Language = 'English'" 'This is a required Field
        ' EnglishStatus always copies Status, while Language is fixed to 'English'.
        StrArr(4) = "EnglishStatus = '" & Replace(StatusField.Text, "'", "''") & "'"

        Dim bizObject
        Dim y
        Dim RecID
        Dim UserID As String
        bizObject = CreateObject("EasyAccess.biz")

        ' An empty DBID means a new record. The value EASave returns is stored in DBID, so the
        ' next save updates that record instead of inserting again.
        If Trim(DBID.Text) = "" Then

            'Save as New Record
            y = bizObject.EASave("Status", "StatusID", StrArr, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = y

        Else

            'Update Record
            RecID = DBID.Text
            ' As with delete, the ID goes straight into the filter, so a non-numeric value ends
            ' the sub without saving.
            If Not IsNumeric(RecID) Then Exit Sub
            UserID = Session("LoginID")
            y = bizObject.EAupdate(RecID, "Status", "StatusID = " & RecID, UserID, StrArr, Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        bizObject = Nothing

        Save.Text = "Save Status"
        Delete.Text = "Delete Status"
        Yes.Enabled = False
        No.Enabled = False

        Call BindData()
        ' The label is set after rebinding because the record now has an ID, so the next save is
        ' an update.
        Save.Text = "Modify Status"

EndThisClickProcedure:

    End Sub

    Private Sub AssociationsTypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssociationsTypeButton.Click
        Response.Redirect("AssociationTypes.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
