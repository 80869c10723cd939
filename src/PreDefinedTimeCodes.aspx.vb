' Admin page for maintaining pre-defined time codes, each a TimeCode row with four tier values and
' a description. Page_Load checks access, fills the Tier1 list, reloads any record chosen earlier
' and rebinds the grid. Clicking a grid row stores the record ID, the row index and the page index
' in session, then redirects back here, so the next load fills the edit boxes and highlights the
' row. The cascading dropdowns narrow Tier2 to Tier4 by the tiers above, and the Tier buttons copy
' a selection into the edit boxes. Save inserts or updates depending on whether dbid holds an ID,
' and Delete needs a second click on Yes. Every data call goes through a late-bound COM object
' created per method, passing the session's login type, login ID and session ID.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class PreDefinedTimeCodes
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, before the clicked control's handler. The order
    ''' is access checks, culture, first-load tooltips and translation, the Tier1 list, the chosen
    ''' record, then the grid and its highlight.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim rstSearch As ADODB.Recordset ' Define recordset. 
        Dim oConsole As Object
        Dim strProductCode As String
        Dim lngTimeCodeID As Object

        ' Error trapping is switched on only when the Tracing session value is the string False;
        ' otherwise errors propagate to ASP.NET. With trapping on, an error jumps to the empty
        ' TRAP block and the rest of the load is silently skipped.
        If Session("Tracing") = "False" Then On Error GoTo TRAP

        ' Contact and LDAP-Contact logins never see this page; they are sent to the console page
        ' held in session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then

            Response.Redirect(Session("ConsolePage"))
        End If
        ' Cleared on each request because a label keeps programmatically set text in view state,
        ' and an old message script would otherwise run again.
        ErrorMessage.Text = ""

        ' A stored LCID of zero is ignored, so the session keeps its current culture.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ' Non-admins get a message box and the method stops before any data is loaded, so the
        ' lists and grid stay empty.
        If Not IsAdministrator() Then

            ' The text is looked up by language name plus the English phrase and wrapped in a
            ' client-side VBScript MsgBox that the browser runs when the label renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be a .Biz Administrator to view this page.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        'Make sure this user is still logged in and not using multiple browsers
        If StillLoggedIn() = False Then
            ' StillLoggedIn returns False when the login's status row is missing or reads Logged
            ' Out, or when its lookup errors under trapping.
            Response.Redirect("Login.aspx")
        End If

        ' Tooltips are set once; view state carries them across postbacks.
        If Page.IsPostBack = False Then

            'Fill in the tooltips
            LoadToolTip()

        End If

        'Translate the page
        If Not Session("Language") = "English" And Page.IsPostBack = False Then
            ' Captions are translated only on first load; the texts set here persist in view state
            ' on postbacks.
            Translate()
        End If


        rstSearch = New ADODB.Recordset

        ' The Tier1 list is built only while empty; on postback its items come back from view
        ' state, so the query runs once per visit. The leading blank item is the no-selection
        ' entry that ProductDropDown_SelectedIndexChanged tests for.
        If ProductDropDown.Items.Count < 1 Then
            ProductDropDown.Items.Add(" ")
            oConsole = CreateObject("EasyAccess.biz")

            ' The Group By in the filter yields one row per distinct Tier1 value.
            rstSearch = oConsole.EAGet("TimeCode", "Tier1", "1=1 Group By Tier1", 999999, "Tier1 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no time codes at all the method returns here, so the saved record, the page
            ' index and the grid binding below are skipped.
            If rstSearch.EOF Then
                rstSearch.Close()
                oConsole = Nothing
                Exit Sub
            Else
                rstSearch.Sort = "Tier1 ASC"
                rstSearch.MoveFirst()

                ' Each Tier1 value serves as both the item text and the item value.
                While Not rstSearch.EOF
                    'Put product name in the dropdown list box.
                    ProductDropDown.Items.Add(New ListItem(rstSearch.Fields("Tier1").Value, rstSearch.Fields("Tier1").Value))

                    rstSearch.MoveNext()
                End While
                rstSearch.Close()
                oConsole = Nothing
            End If
        End If

        ' DataGrid1_Click sets this key before redirecting back; finding it on a first load means
        ' a row was chosen and its fields must be loaded into the edit boxes.
        lngTimeCodeID = Session("RecordLockTimeCodeID")
        If Not lngTimeCodeID Is Nothing And Not Page.IsPostBack Then

            ' The ID is appended unquoted, e.g. 42 gives the filter TimeCodeID = 42.
            strProductCode = "TimeCodeID = " & lngTimeCodeID
            oConsole = CreateObject("EasyAccess.biz")
            rstSearch = oConsole.EAGet("TimeCode", "*", strProductCode, 500, "TimeCodeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstSearch.EOF = False Then
                ' Putting the ID in dbid switches SaveCategorization_Click from insert to update.
                dbid.Text = lngTimeCodeID
                ' Null columns are skipped because assigning DBNull to a Text property raises a
                ' cast error.
                If Not IsDBNull(rstSearch.Fields("Tier1").Value) Then
                    Product.Text = rstSearch.Fields("Tier1").Value
                End If
                If Not IsDBNull(rstSearch.Fields("Tier2").Value) Then
                    Version.Text = rstSearch.Fields("Tier2").Value
                End If
                If Not IsDBNull(rstSearch.Fields("Tier3").Value) Then
                    Platform.Text = rstSearch.Fields("Tier3").Value
                End If
                If Not IsDBNull(rstSearch.Fields("Tier4").Value) Then
                    Database.Text = rstSearch.Fields("Tier4").Value
                End If

                If Not IsDBNull(rstSearch.Fields("Description").Value) Then
                    Description.Text = rstSearch.Fields("Description").Value
                End If
            End If
            rstSearch.Close()
            oConsole = Nothing
        End If

        'Put the user back to the dataGrid pageindex they were last on
        If Not IsNothing(Session("PreDefinedTimeCodesPageIndex")) Then
            ' Restores the page saved by paging, row clicks, clear or delete; it has to be set
            ' before BindData so the bound rows come from that page.
            DataGrid1.CurrentPageIndex = Session("PreDefinedTimeCodesPageIndex")
        End If


        ' The grid is rebuilt on every request, since BindData clears and re-adds its columns.
        BindData()

        ' HighlightedTimeCodeID holds the row's item index on its page, set by DataGrid1_Click, so
        ' it is applied as SelectedIndex only after the grid is bound to the restored page.
        If Not IsNothing(Session("HighlightedTimeCodeID")) Then
            'They just performed an update
            DataGrid1.SelectedIndex = Session("HighlightedTimeCodeID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White

            ' The save button reads Modify while a row is chosen, matching the update path that a
            ' filled dbid triggers.
            SaveCategorization.Text = Application.Item(Session("Language") & " Modify")
        End If


        ' Keeps normal flow out of the TRAP label.
        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' A missing IsAdmin value counts as not an administrator; AndAlso keeps CBool from being
    ''' reached when the value is Nothing.
    ''' </summary>
    Private Function IsAdministrator() As Boolean
        Return Not IsNothing(Session("IsAdmin")) AndAlso CBool(Session("IsAdmin"))
    End Function

    ''' <summary>
    ''' Only English sessions get tooltips from this method; other languages get none here.
    ''' </summary>
    Private Sub LoadToolTip()

        If Session("Language") = "English" Then

            Product.ToolTip = "This is the Tier1 for this Time Code" 'Help Translated - Complete
            ProductLabel.ToolTip = "This is the Product for this Time Code" 'Help Translated - Complete
            Version.ToolTip = "This is the Version for this Time Code" 'Help Translated - Complete
            VersionLabel.ToolTip = "This is the Version for this Time Code" 'Help Translated - Complete
            Platform.ToolTip = "This is the Platform for this Time Code" 'Help Translated - Complete
            PlatformLabel.ToolTip = "This is the Platform for this Time Code" 'Help Translated - Complete
            Database.ToolTip = "This is the Database for this Time Code" 'Help Translated - Complete
            DatabaseLabel.ToolTip = "This is the Database for this Time Code" 'Help Translated - Complete
            ClearCategorizationInfo.ToolTip = "Click here to clear the Time Code" 'Help Translated - Complete
            SaveCategorization.ToolTip = "Click here to save/modify this Time Code" 'Help Translated - Complete
            DeleteCategorization.ToolTip = "Click here to delete this Time Code" 'Help Translated - Complete
        End If
    End Sub

    ''' <summary>
    ''' Each caption key is the language name, a space and the English text, e.g. a session language
    ''' of French reads the key French Search.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Time Entries")
        Button1.Text = Application.Item(Session("Language") & " Time Codes")

        EnabledLabel.Text = Application.Item(Session("Language") & " Enabled")
        Label1.Text = Application.Item(Session("Language") & " Pre-Defined Time Codes")

        ProductLabel.Text = Application.Item(Session("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session("Language") & " Tier 2")
        PlatformLabel.Text = Application.Item(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application.Item(Session("Language") & " Tier 4")

        Label2.Text = Application.Item(Session("Language") & " Select Existing...")
        EnabledLabel.Text = Application.Item(Session("Language") & " Enabled")

        SaveCategorization.Text = Application.Item(Session("Language") & " Save")
        ClearCategorizationInfo.Text = Application.Item(Session("Language") & " Clear")
        DeleteCategorization.Text = Application.Item(Session("Language") & " Delete")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description")

        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")

        'Navigation
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub

    ''' <summary>
    ''' Resets the form to a new entry: lists, edit boxes, dbid and the delete confirmation, then
    ''' drops the chosen record and highlight from session and redirects so Page_Load starts clean.
    ''' </summary>
    Private Sub ClearCategorizationInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearCategorizationInfo.Click
        'Handles clear button press/Resets everthing back to new categorization
        ProductDropDown.SelectedIndex = 0
        ProductDropDown.SelectedItem.Text = ""
        VersionDropDown.Items.Clear()
        PlatformDropDown.Items.Clear()
        DatabaseDropDown.Items.Clear()
        Product.Text = ""
        Version.Text = ""
        Platform.Text = ""
        Database.Text = ""
        dbid.Text = ""
        Description.Text = ""
        SaveCategorization.Text = Application.Item(Session("Language") & " Save")

        Enabled.SelectedIndex = 0

        DeleteCategorization.Text = Application.Item(Session("Language") & " Delete")
        ' Delete and the Yes/No pair are disabled here; after the redirect below their state comes
        ' from a fresh page load.
        DeleteCategorization.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("RecordLockTimeCodeID")


        'Put the user back to the datagrid pageindex they were last on
        Session.Remove("PreDefinedTimeCodesPageIndex")
        ' Page index zero is stored rather than just removed, so Page_Load sets the grid back to
        ' the first page.
        Session.Add("PreDefinedTimeCodesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        'Unhighlight the row in the datagrid
        Session.Remove("HighlightedTimeCodeID")

        ' The redirect issues a fresh GET, so view state is discarded and Page_Load reruns its
        ' first-load steps, including the Tier1 query.
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    ''' <summary>
    ''' Stores the new page index in session so later redirects return to it, and clears the
    ''' highlight because the stored row index belonged to the previous page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal Sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'Handles the user pressing the next page in the datagrid
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        'Put the user back to the dataGrid pageindex they were last on
        Session.Remove("PreDefinedTimeCodesPageIndex")
        ' Read back by Page_Load, DataGrid1_Click and the redirects that follow them.
        Session.Add("PreDefinedTimeCodesPageIndex", DataGrid1.CurrentPageIndex)
        'Unhighlight the row in the datagrid
        Session.Remove("HighlightedTimeCodeID")
        ' Page_Load already bound the old page before this event fired, so the grid has to be
        ' bound again for the new index.
        BindData()

    End Sub

    ''' <summary>
    ''' Only the ID button column raises the TimeCodeID_Click command; any other command is ignored.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'Handles if the user clicks on any part of the row of the datagrid

        If e.CommandName = "TimeCodeID_Click" Then
            'Value of the TimeCodeID in the datagrid that was clicked
            'Need to convert to string or ADO won't recognize it
            Dim strTimeCodeID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            'Unhighlight the row in the datagrid
            Session.Remove("HighlightedTimeCodeID")
            ' The index is relative to the current page, e.g. the third row on any page stores 2.
            Session.Add("HighlightedTimeCodeID", e.Item.ItemIndex)

            'Put the user back to the dataGrid pageindex they were last on
            Session.Remove("PreDefinedTimeCodesPageIndex")
            ' The current page is saved so the redirect lands on the same page with the row
            ' highlighted.
            Session.Add("PreDefinedTimeCodesPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockTimeCodeID")
            ' The record key from DataKeys is what Page_Load uses to refill the edit boxes and
            ' what Yes_Click deletes by.
            Session.Add("RecordLockTimeCodeID", strTimeCodeID)
            ' The redirect makes the next request a first load, so the Page_Load block guarded by
            ' Not IsPostBack reads the record.
            Response.Redirect("PreDefinedTimeCodes.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Loads every time code, copies the ADO recordset into a DataSet through
    ''' OleDbDataAdapter.Fill, rebuilds the grid columns in code, binds, and then sets the page and
    ''' count labels. Page_Load, paging, save and delete all call it.
    ''' </summary>
    Public Sub BindData()
        Dim ADOrs As ADODB.Recordset ' Define recordset.
        Dim oConsole
        Dim lngtotalRecs
        Dim oG1BC1, oG1BC2, oG1BC3, oG1BC4, oG1BC8 As System.Web.UI.WebControls.BoundColumn
        Dim oG1EBC As System.Web.UI.WebControls.ButtonColumn
        Dim lngStartRecord, lngEndRecord As Integer
        Dim adapter As OleDb.OleDbDataAdapter
        Dim dsTimeCodes As DataSet

        If Session("Tracing") = "False" Then On Error GoTo TRAP

        'Double check and see if the user is still logged in

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ADOrs = New ADODB.Recordset

        oConsole = CreateObject("EasyAccess.biz")
        ADOrs = oConsole.EAGet("TimeCode", "*", "1=1", 99999, "TimeCodeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' RecordCount is read before Fill and is the total across all pages shown in the count
        ' label.
        lngtotalRecs = ADOrs.RecordCount

        adapter = New OleDb.OleDbDataAdapter
        dsTimeCodes = New DataSet
        ' Fill reads the ADO recordset into a DataSet table named Results.
        adapter.Fill(dsTimeCodes, ADOrs, "Results")
        ' Columns are cleared first because BindData runs on every request and again after events;
        ' otherwise the columns would pile up on each call.
        DataGrid1.Columns.Clear()

        ' The ID column is a ButtonColumn, so clicking an ID raises the item command
        ' TimeCodeID_Click handled by DataGrid1_Click.
        oG1EBC = New System.Web.UI.WebControls.ButtonColumn
        oG1EBC.HeaderText = Application.Item(Session("Language") & " ID")
        oG1EBC.DataTextField = "TimeCodeID"
        oG1EBC.CommandName = "TimeCodeID_Click"
        oG1EBC.ItemStyle.ForeColor = System.Drawing.Color.Blue
        oG1EBC.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(oG1EBC)

        oG1BC1 = New System.Web.UI.WebControls.BoundColumn
        oG1BC1.HeaderText = Application.Item(Session("Language") & " Tier1")
        oG1BC1.DataField = "Tier1"
        oG1BC1.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(oG1BC1)

        ' The variable numbering does not follow column order; the grid shows ID, Tier1, Tier2,
        ' Tier3, Tier4 and Description in the order the columns are added.
        oG1BC3 = New System.Web.UI.WebControls.BoundColumn
        oG1BC3.HeaderText = Application.Item(Session("Language") & " Tier2")
        oG1BC3.DataField = "Tier2"
        oG1BC3.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(oG1BC3)

        oG1BC2 = New System.Web.UI.WebControls.BoundColumn
        oG1BC2.HeaderText = Application.Item(Session("Language") & " Tier3")
        oG1BC2.DataField = "Tier3"
        oG1BC2.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(oG1BC2)

        oG1BC4 = New System.Web.UI.WebControls.BoundColumn
        oG1BC4.HeaderText = Application.Item(Session("Language") & " Tier4")
        oG1BC4.DataField = "Tier4"
        oG1BC4.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(oG1BC4)

        oG1BC8 = New System.Web.UI.WebControls.BoundColumn
        oG1BC8.HeaderText = Application.Item(Session("Language") & " Description")
        oG1BC8.DataField = "Description"
        oG1BC8.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(oG1BC8)

        ' Binding uses the CurrentPageIndex already set by Page_Load or the paging handler.
        DataGrid1.DataSource = dsTimeCodes.Tables(0)
        DataGrid1.DataBind()

        ' When the current page has no rows, the grid and page label are hidden and the count is
        ' blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            ' Page numbers are shown 1-based, e.g. index 0 of 3 pages reads Viewing Page 1 Of 3.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            ' The range treats each page as 20 rows: page index 2 with 7 rows shown gives a start
            ' of (3*20)-19 = 41 and an end of 41+7-1 = 47, displayed as 41-47 Of the RecordCount
            ' total.
            lngStartRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            lngEndRecord = (lngStartRecord + DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & lngStartRecord & "-" & lngEndRecord & " " & Application.Item(Session("Language") & " Of") & " " & lngtotalRecs
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        adapter.Dispose()

        oConsole = Nothing
        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' Rebuilds the Tier2 list for the chosen Tier1 and resets Tier3 and Tier4 to the blank entry
    ''' alone, since their old values belonged to another Tier1.
    ''' </summary>
    Private Sub ProductDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductDropDown.SelectedIndexChanged
        Dim rstSearch As ADODB.Recordset ' Define recordset. 
        Dim strSearchCriteria(4) As Object
        Dim oConsole

        If Session("Tracing") = "False" Then On Error GoTo TRAP

        'Double check and see if the user is still logged in

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rstSearch = New ADODB.Recordset

        ' The blank entry's value is a single space, which is the no-selection marker tested
        ' below.
        strSearchCriteria(0) = ProductDropDown.SelectedItem.Value

        'Clear the version and platform dropdown when a change is made here.
        VersionDropDown.Items.Clear()
        VersionDropDown.Items.Add(" ")
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add(" ")
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add(" ")

        ' Choosing the blank Tier1 leaves all three lower lists holding only the blank entry.
        If strSearchCriteria(0) <> " " Then
            oConsole = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled so a value such as O'Neil stays inside the SQL string
            ' literal; Group By gives each Tier2 once.
            rstSearch = oConsole.EAGet("TimeCode", "Tier2", "Tier1 = '" & Replace(strSearchCriteria(0), "'", "''") & "' Group By Tier2", 99999, "Tier2 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst runs only when rows exist, because ADO raises an error for MoveFirst on an
            ' empty recordset.
            If rstSearch.EOF = False Then
                rstSearch.MoveFirst()
            End If
            While Not rstSearch.EOF

                VersionDropDown.Items.Add(rstSearch.Fields("Tier2").Value)
                rstSearch.MoveNext()
            End While
            rstSearch.Close()
            oConsole = Nothing
        End If

        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' Fills Tier3 from the selected Tier1 and Tier2 text and resets Tier4, whose values depend on
    ''' Tier3.
    ''' </summary>
    Private Sub VersionDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionDropDown.SelectedIndexChanged
        Dim rstSearch As ADODB.Recordset ' Define recordset. 
        Dim oConsole
        If Session("Tracing") = "False" Then On Error GoTo TRAP

        'Double check and see if the user is still logged in

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rstSearch = New ADODB.Recordset

        oConsole = CreateObject("EasyAccess.biz")
        ' Item Text is used here; for these lists the text and value are the same string.
        rstSearch = oConsole.EAGet("TimeCode", "Tier3", "Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "' and Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "' Group By Tier3", 99999, "Tier3 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' If the chosen Tier1 and Tier2 have no Tier3 values, the Tier3 and Tier4 lists are reset
        ' to the blank item.
        If rstSearch.EOF Then
            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add(" ")
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add(" ")
            rstSearch.Close()
            oConsole = Nothing
            Exit Sub
        End If
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add(" ")
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add(" ")

        If rstSearch.EOF = False Then
            rstSearch.MoveFirst()
        End If

        While Not rstSearch.EOF
            PlatformDropDown.Items.Add(rstSearch.Fields("Tier3").Value)

            rstSearch.MoveNext()
        End While

        rstSearch.Close()
        oConsole = Nothing

        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' Fills Tier4 from all three selected tiers, each with its quotes doubled.
    ''' </summary>
    Private Sub PlatformDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlatformDropDown.SelectedIndexChanged
        Dim rstSearch As ADODB.Recordset ' Define recordset. 
        Dim oConsole
        If Session("Tracing") = "False" Then On Error GoTo TRAP

        'Double check and see if the user is still logged in

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        rstSearch = New ADODB.Recordset

        oConsole = CreateObject("EasyAccess.biz")
        rstSearch = oConsole.EAGet("TimeCode", "Tier4", "Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "' And Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "' and Tier3 = '" & Replace(PlatformDropDown.SelectedItem.Text, "'", "''") & "' Group by Tier4", 99999, "Tier4 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' If there are no Tier4 values, the Tier4 list is reset to the blank item.
        If rstSearch.EOF Then
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add(" ")
            rstSearch.Close()
            oConsole = Nothing
            Exit Sub

        End If
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add(" ")

        If rstSearch.EOF = False Then
            rstSearch.MoveFirst()
        End If

        While Not rstSearch.EOF
            DatabaseDropDown.Items.Add(rstSearch.Fields("Tier4").Value)

            rstSearch.MoveNext()
        End While

        rstSearch.Close()
        oConsole = Nothing

        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' Choosing a Tier4 copies it straight into the Tier4 box, whereas Tier1 to Tier3 need their
    ''' Tier buttons.
    ''' </summary>
    Private Sub DatabaseDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseDropDown.SelectedIndexChanged
        Database.Text = DatabaseDropDown.SelectedItem.Value
    End Sub

    ''' <summary>
    ''' Builds one column = value clause per field in slots 0 to 4 and hands the array to the COM
    ''' object: insert when dbid is empty, otherwise an update keyed by dbid.
    ''' </summary>
    Private Sub SaveCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCategorization.Click
        Dim strSearchCriteria As Object()
        Dim oConsole As Object
        Dim rstSearch As Object

        Dim lngCategorizationID As Object
        Dim strUser As String

        If Session("Tracing") = "False" Then On Error GoTo TRAP

        ' Non-admins are ignored without a message here.
        If Not IsAdministrator() Then
            Exit Sub
        End If

        ' Tier1 is the only required field; a message box is sent back and nothing is saved.
        If Product.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Tier1.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

            Exit Sub
        End If


        ' ReDim gives 256 slots; only slots 0 to 4 are filled and the rest stay Nothing.
        ReDim strSearchCriteria(255)
        strSearchCriteria(0) = "Tier1 = '" & Replace(Product.Text, "'", "''") & "'"

        ' A blank Version yields Tier2 = '' and O'Neil yields Tier2 = 'O''Neil'; Tier3 and Tier4
        ' follow the same pattern.
        If Not IsNothing(Version.Text) And Version.Text <> "" Then
            strSearchCriteria(1) = "Tier2 = '" & Replace(Version.Text, "'", "''") & "'"
        Else
            strSearchCriteria(1) = "Tier2 = ''"
        End If

        If Not IsNothing(Platform.Text) And Platform.Text <> "" Then
            strSearchCriteria(2) = "Tier3 = '" & Replace(Platform.Text, "'", "''") & "'"
        Else
            strSearchCriteria(2) = "Tier3 = ''"
        End If

        If Not IsNothing(Database.Text) And Database.Text <> "" Then
            strSearchCriteria(3) = "Tier4 = '" & Replace(Database.Text, "'", "''") & "'"
        Else
            strSearchCriteria(3) = "Tier4 = ''"
        End If

        ' Trim is applied only for the test: all-space text is stored as empty, while other text
        ' is stored untrimmed.
        If Not IsNothing(Description.Text) And Trim(Description.Text) <> "" Then
            strSearchCriteria(4) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            strSearchCriteria(4) = "Description = ''"
        End If

        oConsole = CreateObject("EasyAccess.biz")
        If dbid.Text = "" Then
            ' Create the Record 
            rstSearch = oConsole.EASave("TimeCode", "TimeCodeID", strSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EASave returns the new ID, which is kept so that the next Save updates this record.
            If rstSearch > 0 Then dbid.Text = rstSearch
        Else
            'Update the record
            lngCategorizationID = dbid.Text
            strUser = Session("LoginID")
            ' Val turns the dbid text into a number for the filter, e.g. 42 gives TimeCodeID = 42.
            rstSearch = oConsole.EAupdate(lngCategorizationID, "TimeCode", "TimeCodeID = " & Val(lngCategorizationID), strUser, strSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        oConsole = Nothing
        ' Rebinding shows the saved values; the button then reads Modify because dbid now holds an
        ' ID.
        BindData()
        SaveCategorization.Text = Application.Item(Session("Language") & " Modify")
        DeleteCategorization.Text = Application.Item(Session("Language") & " Delete")
        ' Enabling Delete and disabling Yes and No also cancels any delete confirmation that was
        ' pending.
        DeleteCategorization.Enabled = True
        Yes.Enabled = False
        No.Enabled = False


        Exit Sub
TRAP:
    End Sub

    ''' <summary>
    ''' First step of a two-click delete: it only arms Yes and No and relabels the button, and
    ''' Yes_Click does the removal.
    ''' </summary>
    Private Sub DeleteCategorization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCategorization.Click
        If Session("Tracing") = "False" Then On Error GoTo TRAP
        If Not IsAdministrator() Then
            Exit Sub
        End If
        ' A highlight exists only after a grid row click has redirected back to this page.
        If IsNothing(Session("HighlightedTimeCodeID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Time code to delete from the Datagrid.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Yes.Enabled = True
        No.Enabled = True
        DeleteCategorization.Text = Application.Item(Session("Language") & " Are You Sure?")
        ' Delete stays disabled while the confirmation is pending; Yes_Click or No_Click
        ' re-enables it.
        DeleteCategorization.Enabled = False

        Exit Sub
TRAP:
    End Sub
    ''' <summary>
    ''' Deletes the record DataGrid1_Click stored, then clears the selection and paging and
    ''' redirects for a clean load.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim strDelete As String
        Dim vResults As Object
        Dim oConsole As Object
        If Session("Tracing") = "False" Then On Error GoTo TRAP

        If Not IsAdministrator() Then
            Exit Sub
        End If

        If IsNothing(Session("HighlightedTimeCodeID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Time Code to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The key comes from RecordLockTimeCodeID, e.g. 42 gives TimeCodeID = 42.
        strDelete = "TimeCodeID = " & Session("RecordLockTimeCodeID")

        oConsole = CreateObject("EasyAccess.biz")
        vResults = oConsole.EADelete("TimeCode", strDelete, Session("LoginType"), Session("LoginID"), Session.SessionID)

        oConsole = Nothing
        Session.Remove("HighlightedTimeCodeID")
        Session.Remove("HighlightedTimeCodeDBID")
        No.Enabled = False
        Yes.Enabled = False
        DeleteCategorization.Text = Application.Item(Session("Language") & " Delete")
        DeleteCategorization.Enabled = True
        'Put the user back to the datagrid pageindex they were last on
        Session.Remove("PreDefinedTimeCodesPageIndex")
        ' Returning to page zero keeps the stored index valid if the deletion reduces the page
        ' count.
        Session.Add("PreDefinedTimeCodesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        'Unhighlight the row in the datagrid
        Session.Remove("HighlightedTimeCodeID")
        BindData()
        Response.Redirect("PreDefinedTimeCodes.aspx")
        Exit Sub
TRAP:
    End Sub

    ''' <summary>
    ''' Cancels the pending delete and restores the button to how DeleteCategorization_Click found
    ''' it.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        No.Enabled = False
        Yes.Enabled = False
        DeleteCategorization.Text = Application.Item(Session("Language") & " Delete")
        DeleteCategorization.Enabled = True
    End Sub
    ''' <summary>
    ''' Abandon drops every stored selection and login value before the user returns to the login
    ''' page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo TRAP
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
TRAP:

    End Sub

    ''' <summary>
    ''' Looks up this login's status in Agents and, when no agent row exists, in LDAPLogin. A
    ''' missing row, a Logged Out status or an error under trapping gives False; a null status
    ''' counts as logged out for agents but as logged in for LDAP logins.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim strAgentID As String
        Dim CheckRS As ADODB.Recordset
        Dim oConsole As Object

        If Session("Tracing") = "False" Then On Error GoTo TRAP
        ' Quotes are doubled so the ID stays inside the SQL literal.
        strAgentID = Replace(Session("LoginID"), "'", "''")

        oConsole = CreateObject("EasyAccess.biz")
        ' A row cap of 1 is enough because only the first status is read.
        CheckRS = oConsole.EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If CheckRS.EOF = True Then
            StillLoggedIn = False
            CheckRS.Close()
            oConsole = Nothing

            'Fix for LDAP
            oConsole = CreateObject("EasyAccess.biz")
            CheckRS = oConsole.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If CheckRS.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(CheckRS.Fields("Status").Value) AndAlso CheckRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            CheckRS.MoveFirst()
            If IsDBNull(CheckRS.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf CheckRS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        CheckRS.Close()
        oConsole = Nothing
        Exit Function
' The TRAP path returns the Boolean default, False.
TRAP:

        Exit Function
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'Take the user to the ChangeProfile page for this agent.
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo TRAP
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
TRAP:

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        'My Open Incidents Link
        'Added for the UpdateSearch page - 4.1.2

        Session.Remove("OpenIncidentRedirect")
        ' The flag is removed and added again so it reads True for the next page.
        Session.Add("OpenIncidentRedirect", "True")

        'Call the Update Search Page
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        'Performs the search for all priority1 open incidents and 
        'sends the viewer to the UpdateSearch page
        'Added for the Search page 4.1.2

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        'Call the Update Search Page
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        '4.1.2

        'Take the user directly to the Incident page
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The same session console page that Page_Load sends contact logins to.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Response.Redirect("TimeTracking.aspx")
    End Sub

    ''' <summary>
    ''' The Tier buttons copy the current list text into the edit boxes that
    ''' SaveCategorization_Click reads.
    ''' </summary>
    Private Sub Tier1Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier1Button.Click
        Product.Text = ProductDropDown.SelectedItem.Text
    End Sub

    Private Sub Tier2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2Button.Click
        Version.Text = VersionDropDown.SelectedItem.Text
    End Sub

    Private Sub Tier3Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3Button.Click
        Platform.Text = PlatformDropDown.SelectedItem.Text
    End Sub

    Private Sub Tier4Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier4Button.Click
        Database.Text = DatabaseDropDown.SelectedItem.Text
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        'Open up the help site
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
