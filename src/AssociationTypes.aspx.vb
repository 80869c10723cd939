Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Class AssociationTypes
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Error trapping is switched on only when the session's Tracing value is the string
        ' "False"; otherwise errors propagate unhandled, so the full exception surfaces while
        ' tracing.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Contact logins, plain or LDAP, are sent to their console page; Response.Redirect ends
        ' the request, so none of the form loading below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        If Not (Page.IsPostBack) Then
            ' LastPage is reset only when arriving from a different page, compared
            ' case-insensitively on the path alone; a self-referral such as the redirect in
            ' DataGrid1_Click keeps the earlier value, so GoBack still leads past this page.
            ' Example: arriving from Search.aspx stores that full URL, arriving from
            ' AssociationTypes.aspx leaves LastPage as it was.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                ' With no referrer, as with a typed URL, LastPage stays removed and GoBack_Click
                ' then does nothing.
                If Not (IsNothing(Request.UrlReferrer)) Then
                    Session.Add("LastPage", Request.UrlReferrer.ToString)
                End If
            End If
        End If
        ' ErrorMessage carries client-side MsgBox script, so it is emptied each request to keep an
        ' earlier message from popping up again.
        ErrorMessage.Text = ""
        Dim objRec As New ADODB.Recordset
        Dim strSearchCriteria As String
        ' The dropdowns keep their items across postbacks, so they are filled only while empty.
        ' Item 0 is a single-space placeholder that the save validation treats as nothing selected
        ' and that a loaded record overwrites with its own value.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            Dim obiBiz As Object = CreateObject("EasyAccess.biz")
            ' Requests up to 100 licensed modules sorted by name, passing the login type, login ID
            ' and session ID as every business-object call here does.
            objRec = obiBiz.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is called only when rows exist; on an empty recordset EOF is already true
            ' and the loop is skipped.
            If objRec.EOF = False Then objRec.MoveFirst()

            Do While objRec.EOF = False
                EAModule.Items().Add(objRec.Fields.Item("EAModule").Value)
                objRec.MoveNext()
            Loop
            objRec.Close()
            ' Releases this page's reference to the business object before the next one is
            ' created.
            obiBiz = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Dim obiBiz As Object = CreateObject("EasyAccess.biz")
            ' Status choices come from the list kept for the AssociationType entity, not from the
            ' table itself.
            objRec = obiBiz.getStatusList("AssociationType", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRec.EOF = False Then objRec.MoveFirst()

            Do While objRec.EOF = False
                Status.Items().Add(objRec.Fields.Item("Status").Value)
                objRec.MoveNext()
            Loop
            objRec.Close()
            obiBiz = Nothing
        End If

        ' Runs only on first load: the ID stored by DataGrid1_Click is loaded into the form; on
        ' postback the controls already hold the user's edits, which this would overwrite.
        If Not (IsNothing(Session("RecordLockAssociationTypeID"))) And Not (Page.IsPostBack) Then
            strSearchCriteria = "AssociationTypeID = " & Session("RecordLockAssociationTypeID")
            Dim obiBiz As Object = CreateObject("EasyAccess.biz")
            objRec = obiBiz.EAGet("AssociationType", "*", strSearchCriteria, 200, "AssociationTypeID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objRec.EOF = False Then
                ' DBID holds the key of the record being edited; an empty DBID makes Save insert a
                ' new row and makes Delete refuse.
                DBID.Text = objRec.Fields.Item("AssociationTypeID").Value
                If IsDBNull(objRec.Fields.Item("PrimaryAssociationType").Value) = False Then PrimaryAssociation.Text = objRec.Fields.Item("PrimaryAssociationType").Value
                If IsDBNull(objRec.Fields.Item("SecondaryAssociationType").Value) = False Then SecondaryAssociationType.Text = objRec.Fields.Item("SecondaryAssociationType").Value
                If IsDBNull(objRec.Fields.Item("EAModule").Value) = False Then
                    ' The stored module is written into the placeholder item 0 and selected,
                    ' instead of finding a matching list item, so the list can show the value at
                    ' the top and again further down. Clear_Click and Yes_Click write the space
                    ' back.
                    EAModule.Items(0).Text = objRec.Fields.Item("EAModule").Value
                    EAModule.SelectedIndex = 0
                End If
                If IsDBNull(objRec.Fields.Item("Status").Value) = False Then
                    Status.Items(0).Text = objRec.Fields.Item("Status").Value
                    Status.SelectedIndex = 0
                End If
            End If
            ' The recordset is closed whether or not a row was found.
            objRec.Close()
            obiBiz = Nothing
            ' The button caption marks the form as editing an existing record.
            SaveAssociationType.Text = "Modify Association Type"
        End If

        'Reset the pageindex so search results display as they should
        If Not (IsNothing(Session("AssociationTypesPageIndex"))) Then
            ' A redirect back to this page is a fresh GET, so the grid would start on page 0; the
            ' page chosen in DataGrid1_Paged is restored from the session before binding.
            DataGrid1.CurrentPageIndex = Session("AssociationTypesPageIndex")
        End If

        ' BindData runs on every request, postbacks included, and rebuilds the columns each time.
        BindData()

        If Not (IsNothing(Session("HighlightedAssociationTypeID"))) Then
            ' The stored value is the row's ItemIndex on the current grid page, as set in
            ' DataGrid1_Click, which is why paging removes it.
            DataGrid1.SelectedIndex = Session("HighlightedAssociationTypeID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If
        Exit Sub
PageError:
        ' Response.Redirect raises ThreadAbortException, so that exception is excluded to keep a
        ' normal redirect from showing an error box. The message is a VBScript MsgBox block titled
        ' with the session's MsgBoxTitle.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""An error occurred while loading Association Types.  "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' Unlike most handlers here, trapping is unconditional; any error ends the handler
        ' silently.
        On Error GoTo PageError

        Response.Redirect("ChangePassword.aspx")
        Exit Sub
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces any earlier OpenIncidentRedirect value with "True" by removing then adding it, then
    ''' goes to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern with the Priority1Redirect flag before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets StartNewIncident to "True" before opening Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Goes to the page recorded in Page_Load; if none was recorded, the click just redisplays this
    ''' page.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Not (IsNothing(Session("LastPage"))) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Abandoning the session also drops the record lock, page index and highlight values this
        ' page keeps there.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' The new page index is stored in the session so it survives the redirect in DataGrid1_Click.
    ''' The highlight is removed because its row index refers to the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        '7/24/2006 - Reset the page index variable so you return to
        'the page you were on within the search results
        Session.Remove("AssociationTypesPageIndex")
        Session.Add("AssociationTypesPageIndex", DataGrid1.CurrentPageIndex)

        Session.Remove("HighlightedAssociationTypeID")
        BindData()
    End Sub
    ''' <summary>
    ''' Reacts only to the ID button column, whose CommandName BindData sets: it stores the row's
    ''' key as the record to edit and its row position for highlighting, then redirects to this page
    ''' so Page_Load takes the first-load path and fills the form.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AssociationTypeID_Click" Then

            ' DataKeys holds key values filled from the grid's DataKeyField during binding;
            ' e.Item.ItemIndex is the row's position on the current page, not a database ID.
            Dim cellContent As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))

            Session.Remove("RecordLockAssociationTypeID")
            Session.Add("RecordLockAssociationTypeID", cellContent)

            Session.Remove("HighlightedAssociationTypeID")
            Session.Add("HighlightedAssociationTypeID", e.Item.ItemIndex)

            ' Because the referrer is this same page, Page_Load keeps LastPage unchanged.
            Response.Redirect("AssociationTypes.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Loads up to 1000 association types sorted by primary type from a business object that
    ''' returns a DataSet, rebuilds the five grid columns, binds, and fills the page and count
    ''' labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim myObiBiz As Object
        Dim DS As Data.DataSet
        Dim btnHeaderID As New ButtonColumn
        Dim bdHeaderPrimaryAssociationType, bdHeaderSecondaryAssociationType As BoundColumn
        DS = New Data.DataSet
        Dim numFound As Object
        Dim btnHeaderStatus As BoundColumn

        myObiBiz = CreateObject("BizClass.NET")
        ' The criteria "1=1" matches every row, so only the 1000 row limit caps the result.
        DS = myObiBiz.EAGet("AssociationType", "*", "1=1", 1000, "PrimaryAssociationType Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        numFound = DS.Tables(0).Rows.Count
        ' Columns are cleared first because BindData can run twice in one request, from Page_Load
        ' and again from a button handler, and each call would otherwise append another five
        ' columns.
        DataGrid1.Columns.Clear()
        btnHeaderID.HeaderText = "ID"
        btnHeaderID.DataTextField = "AssociationTypeID"
        ' This CommandName is the value DataGrid1_Click checks for.
        btnHeaderID.CommandName = "AssociationTypeID_Click"
        btnHeaderID.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(btnHeaderID)

        bdHeaderPrimaryAssociationType = New BoundColumn
        bdHeaderPrimaryAssociationType.HeaderText = "Primary Association Type"
        bdHeaderPrimaryAssociationType.DataField = "PrimaryAssociationType"
        DataGrid1.Columns.Add(bdHeaderPrimaryAssociationType)

        bdHeaderSecondaryAssociationType = New BoundColumn
        bdHeaderSecondaryAssociationType.HeaderText = "Secondary Association Type"
        bdHeaderSecondaryAssociationType.DataField = "SecondaryAssociationType"
        DataGrid1.Columns.Add(bdHeaderSecondaryAssociationType)

        Dim bdHeaderEAModule As New BoundColumn
        bdHeaderEAModule.HeaderText = "EAModule"
        bdHeaderEAModule.DataField = "EAModule"
        DataGrid1.Columns.Add(bdHeaderEAModule)

        btnHeaderStatus = New BoundColumn()
        btnHeaderStatus.HeaderText = "Status"
        btnHeaderStatus.DataField = "Status"
        DataGrid1.Columns.Add(btnHeaderStatus)


        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()
        ' An empty result hides the grid and its page label.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the session's gbl_SearchCriteriaString starts with "1=2", the count label is
            ' left blank instead of reporting nothing found.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                'Search did not come from anywhere this DataGrid() control exists
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Association Types found."
            End If
        Else
            PageLabel1.Text = "Viewing Page " & CStr(DataGrid1.CurrentPageIndex + 1) & " of " & CStr(DataGrid1.PageCount)
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            ' The 20 rows per page is fixed here and must agree with the grid's page size for the
            ' range to be right. Example: page index 2 gives 3*20-19 = 41; with 7 rows on that
            ' page the end is 41+7-1 = 47, shown as "Displaying 41-47 of 47".
            Dim intNumFoundStart As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim intNumFoundEnd As Integer = intNumFoundStart + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & CStr(intNumFoundStart) & "-" & CStr(intNumFoundEnd) & " of " & numFound & " Association Types Found"
            NumFoundLabel.ForeColor = Color.White
        End If
        ' The grid has already built its items from the table, so the DataSet can be disposed.
        DS.Dispose()


        myObiBiz = Nothing
        Exit Sub
PageError:
        Exit Sub
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Returns the form to new-record mode: blank fields, placeholder items set back to a single
    ''' space, session lock and highlight removed, page reset to 0, and any pending delete
    ''' confirmation cancelled.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        PrimaryAssociation.Text = ""
        SecondaryAssociationType.Text = ""
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = " "
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = " "
        DBID.Text = ""
        Session.Remove("HighlightedAssociationTypeID")
        Session.Remove("RecordLockAssociationTypeID")
        Session.Remove("AssociationTypesPageIndex")
        Session.Add("AssociationTypesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        SaveAssociationType.Text = "Save Association Type"
        DeleteAssociationType.Text = "Delete Association Type"
        Yes.Enabled = False
        No.Enabled = False
        BindData()
    End Sub

    ''' <summary>
    ''' Checks the four inputs in order (primary, secondary, module, status) and reports only the
    ''' first one missing, then builds column assignments and inserts or updates depending on DBID.
    ''' </summary>
    Private Sub SaveAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAssociationType.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        Dim strReturn As Object
        If Len(Trim(PrimaryAssociation.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Primary Association Type.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Len(Trim(SecondaryAssociationType.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Secondary Association Type. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If EAModule.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the EAModule this Association Type is for. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Status.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Status of this Association Type.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The array has 256 slots; only the first four are filled and the rest stay Nothing.
        Dim r(255) As Object

        '7/14/06 - Change the way apostrophe's are handled
        r(0) = "PrimaryAssociationType = '" & Replace(PrimaryAssociation.Text, "'", "''") & "'"
        '7/14/06 - Change the way apostrophe's are handled
        r(1) = "SecondaryAssociationType = '" & Replace(SecondaryAssociationType.Text, "'", "''") & "'"
        '7/14/06 - Change the way apostrophe's are handled
        r(2) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
        '7/14/06 - Change the way apostrophe's are handled
        r(3) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"

        Dim myObiBiz As Object = CreateObject("EasyAccess.biz")

        ' An empty DBID means a new record: EASave's return is stored in DBID so later saves
        ' update that row. Otherwise the ID is also passed through Val for the criteria, so "12"
        ' gives 12 and non-numeric text gives 0.
        If Trim(DBID.Text) = "" Then
            strReturn = myObiBiz.EASave("AssociationType", "AssociationTypeID", r, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = strReturn
        Else
            strReturn = DBID.Text
            Dim straLoginID As String = Session("LoginID")
            strReturn = myObiBiz.EAupdate(strReturn, "AssociationType", "AssociationTypeID = " & Val(strReturn), straLoginID, r, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        myObiBiz = Nothing

        BindData()
        ' After saving, the form is in edit mode and any pending delete confirmation is cancelled.
        SaveAssociationType.Text = "Modify Association Type"
        DeleteAssociationType.Enabled = True
        DeleteAssociationType.Text = "Delete Association Type"
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
PageError:
        ' A trapped error reports a failed save; with tracing on, the error propagates instead.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Association Type could not be saved.  "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: it needs a loaded record, then disables Delete and enables
    ''' Yes and No; nothing is removed until Yes_Click runs.
    ''' </summary>
    Private Sub DeleteAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociationType.Click
        If Trim(DBID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Association Type to delete.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAssociationType.Text = "Are You Sure?"
        DeleteAssociationType.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        Dim strReturn As Object
        Dim myObiBiz As Object = CreateObject("EasyAccess.biz")

        ' Deletes by the numeric ID from DBID; Val gives 0 for non-numeric text.
        strReturn = myObiBiz.EADelete("AssociationType", "AssociationTypeID = " & Val(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)

        myObiBiz = Nothing

        ' The same reset as Clear_Click, so the deleted record is left in neither the form nor the
        ' session.
        PrimaryAssociation.Text = ""
        SecondaryAssociationType.Text = ""
        Status.SelectedIndex = 0
        Status.SelectedItem.Text = " "
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = " "
        DBID.Text = ""
        Session.Remove("HighlightedAssociationTypeID")
        Session.Remove("RecordLockAssociationTypeID")
        Session.Remove("AssociationTypesPageIndex")
        Session.Add("AssociationTypesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        SaveAssociationType.Text = "Save Association Type"
        DeleteAssociationType.Text = "Delete Association Type"
        Yes.Enabled = False
        No.Enabled = False
        BindData()
        Exit Sub
PageError:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Cancels the pending delete and restores the Delete button.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociationType.Text = "Delete Association Type"
        DeleteAssociationType.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' Plain navigation handlers; each redirect ends the current request.
    ''' </summary>
    Private Sub StatusButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusButton.Click
        Response.Redirect("Status.aspx")
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
