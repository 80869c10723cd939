' Lists the keywords attached to the knowledgebase entry whose ID is held in session under
' RecordLockKBID, and lets the user add a keyword or delete a selected one. All data access goes
' through a late-bound business object made with CreateObject; its EAGet, EASave and EADelete
' calls take a table, fields or values, a where clause, and the caller's login type, login ID and
' session ID. Page_Load checks read permission, labels and translates the controls, restores the
' grid page, binds the grid and re-highlights the chosen row. Each action ends in a redirect back
' to this page, so state lives in session keys such as KnowledgebaseKeywordsPageIndex, the three
' HighlightedKeyword keys and KnowledgebaseKeyword. Deleting takes two steps: DeleteKeyword turns
' into a confirmation prompt, and KBYesButton or KBNoButton then completes or cancels it.
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Partial Class KnowledgebaseKeywords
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
    ''' Tooltips are set only for English sessions, because Translate sets no tooltips. Page_Load
    ''' calls this only on the first request, since the controls keep their tooltips across
    ''' postbacks.
    ''' </summary>
    Private Sub LoadTooltips()
        If Session.Item("Language") = "English" Then
            KeywordSearchList.ToolTip = "Please enter Keywords to search on"
            AddKeyword.ToolTip = "Click here to add a Keyword"
            DeleteKeyword.ToolTip = "Click here to delete a Keyword"
        End If
    End Sub

    ''' <summary>
    ''' Each caption is read from application state under the key "&lt;Language&gt; &lt;English
    ''' caption&gt;". For example, a session language of French reads "French Search" for
    ''' SearchButton. Page_Load calls this only when the language is not English, so the English
    ''' captions come from the page markup.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Knowledgebase.Text = Application.Item(Session.Item("Language") & " Knowledgebase")
        ResolutionButton.Text = Application.Item(Session.Item("Language") & " Resolution")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        AttachmentsButton.Text = Application.Item(Session.Item("Language") & " Attachments")
        KeywordsButton.Text = Application.Item(Session.Item("Language") & " Keyword")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        AddKeywordListLabel.Text = Application.Item(Session.Item("Language") & " Add Keyword")
        ClearKeywords.Text = Application.Item(Session.Item("Language") & " Clear")
        AddKeyword.Text = Application.Item(Session.Item("Language") & " Add Keyword")
        DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Delete Keyword")
        KBYesButton.Text = Application.Item(Session.Item("Language") & " Yes")
        KBNoButton.Text = Application.Item(Session.Item("Language") & " No")
    End Sub


    ''' <summary>
    ''' The typed keyword is stored before leaving so that RestoreDirtyData can refill the box when
    ''' the user returns to this page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub AddKeyword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddKeyword.Click
        Dim objBizLogic As Object
        Dim recBizLogic As ADODB.Recordset
        Dim Keywords(255) As Object
        Dim rtn
        ' Error trapping is on only when Tracing is "False". Otherwise errors surface, and with
        ' trapping any error ends the method at Err_Proc, which tells the user.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        ' Keywords belong to the knowledgebase entry held in session, so nothing can be added
        ' until one is being viewed.
        If IsNothing(Session.Item("RecordLockKBID")) Then
            ' The message is a client-side VBScript MsgBox placed in the ErrorMessage label, so it
            ' shows when the browser renders the page; Page_Load blanks the label on every
            ' request.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You must be viewing a Knowledgebase in order to add Keywords.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If IsNothing(KeywordSearchList) Or KeywordSearchList.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " Please enter the Keyword to add.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not CheckPermissions(Session.Item("LoginID"), "Create", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You do not have Knowledgebase Create Permission, and cannot add a Keyword.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        objBizLogic = CreateObject("EasyAccess.biz")
        ' Looks for a row with the same KBID and the exact keyword text. Single quotes are doubled
        ' so the text stays one SQL string literal: O'Brien becomes 'O''Brien'. Any returned row
        ' means the keyword is a duplicate.
        recBizLogic = objBizLogic.EAGet("KnowledgebaseKeywords", "KBKeywordID", "KBID = " & Session.Item("RecordLockKBID") & " And KBKeyword = '" & Replace(KeywordSearchList.Text, "'", "''") & "'", 2, "KBKeywordID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If Not recBizLogic.EOF Then
            recBizLogic.Close()
            objBizLogic = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " This keyword already exists for this Knowledgebase.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        recBizLogic.Close()
        objBizLogic = Nothing
        ' EASave receives "field = value" strings in the array. Only the first two of its 256
        ' slots are filled here, and KBKeywordID is passed as the key field.
        Keywords(0) = "KBKeyWord = '" & Replace(KeywordSearchList.Text, "'", "''") & "'"
        Keywords(1) = "KBID = " & Session.Item("RecordLockKBID")
        objBizLogic = CreateObject("EasyAccess.biz")
        rtn = objBizLogic.EASave("KnowledgeBaseKeyWords", "KBKeywordID", Keywords, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        objBizLogic = Nothing
        KeywordSearchList.Text = ""
        ClearDirtyData()
        ' The redirect reloads the page so the new keyword appears in the grid. Response.Redirect
        ' ends the response by raising ThreadAbortException; with trapping on, that lands at
        ' Err_Proc, which is why the test below ignores it. A normal fall-through reaches Err_Proc
        ' with Err.Number 0 and also shows nothing.
        Response.Redirect("KnowledgebaseKeywords.aspx")
Err_Proc:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Keyword could not be added.  "", vbExclamation, """ & Session.Item("MsgBoxTitle") & """</script>"
        End If
    End Sub



    ''' <summary>
    ''' LDAP logins are checked under the shared IDs "LDAP-Agent" or "LDAP-Contact" instead of the
    ''' user's own ID. If an error is trapped before the result is assigned, the function returns
    ''' its default of False, so a failure counts as denied.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim objBizLogic
        Dim rtn As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        If Session.Item("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session.Item("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        objBizLogic = CreateObject("EasyAccess.biz")
        rtn = objBizLogic.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        CheckPermissions = rtn
        objBizLogic = Nothing
Err_Proc:
    End Function

    Public Function SetLoginView()
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        If Session.Item("LoginType") = "Contact" Then
        End If
Err_Proc:
    End Function

    ''' <summary>
    ''' The new page index goes into session because Page_Load restores it on the next request. The
    ''' highlight is dropped because the stored row index belongs to the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("KnowledgebaseKeywordsPageIndex")
        Session.Add("KnowledgebaseKeywordsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedKeywordID")
        ' A pending delete confirmation is detected by comparing the button caption with the
        ' translated "Are you sure?" text. When it matches, the buttons return to their idle state
        ' with DeleteKeyword disabled, since no row is selected any more.
        If DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Are you sure?") Then
            DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Delete Keyword")
            DeleteKeyword.Enabled = False
            KBYesButton.Enabled = False
            KBNoButton.Enabled = False
        End If
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the command from the ID button column. It stores the row index within the current
    ''' page (for re-highlighting), the database key from DataKeys, and the keyword text that
    ''' KBYesButton_Click uses in its delete filter.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "KBKeywordID_Click" Then
            Dim KBKeywordID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' These colours are lost in the redirect below; Page_Load reapplies them from
            ' HighlightedKeywordID.
            e.Item.BackColor = System.Drawing.Color.Gray
            e.Item.ForeColor = System.Drawing.Color.White
            Session.Remove("HighlightedKeywordID")
            Session.Add("HighlightedKeywordID", e.Item.ItemIndex)
            Session.Remove("HighlightedKeywordDBID")
            Session.Add("HighlightedKeywordDBID", KBKeywordID)
            Session.Remove("HighlightedKeyword")
            ' BindData HTML-encodes the keyword before binding, so the cell text is decoded here
            ' to get back the raw value stored in the database.
            Session.Add("HighlightedKeyword", Server.HtmlDecode(e.Item.Cells(1).Text))
            Response.Redirect("KnowledgebaseKeywords.aspx")
        End If
    End Sub

    Sub BindData()
        Dim objBizLogic As Object
        Dim recBizLogic As New ADODB.Recordset
        Dim RecCount As Object
        Dim MySqlAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim MyDataSet As System.Data.DataSet
        Dim BoundColumn As System.Web.UI.WebControls.BoundColumn
        Dim KnowledgebaseID As Long
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        ' CLng turns a missing session value into 0, so without a selected entry the query asks
        ' for KBID = 0.
        KnowledgebaseID = CLng(Session.Item("RecordLockKBID"))
        objBizLogic = CreateObject("EasyAccess.biz")
        ' Fetches at most 999 keyword rows for the entry, sorted alphabetically.
        recBizLogic = objBizLogic.EAGet("KnowledgeBaseKeyWords", "KBKeyWord, KBKeywordID", "KBID = " & KnowledgebaseID, 999, "KBKeyWord Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        RecCount = recBizLogic.RecordCount
        MySqlAdapter = New System.Data.OleDb.OleDbDataAdapter
        MyDataSet = New System.Data.DataSet
        ' OleDbDataAdapter.Fill copies the ADO recordset into a DataTable named "Results", which
        ' the grid can bind to.
        MySqlAdapter.Fill(MyDataSet, recBizLogic, "Results")
        Dim KeywordRow As System.Data.DataRow
        For Each KeywordRow In MyDataSet.Tables(0).Rows
            ' Keywords are encoded before binding so that markup typed as a keyword shows as text;
            ' DataGrid1_Click reverses this with HtmlDecode.
            If Not IsDBNull(KeywordRow("KBKeyword")) Then
                KeywordRow("KBKeyword") = Server.HtmlEncode(CStr(KeywordRow("KBKeyword")))
            End If
        Next
        ' Columns are rebuilt on every bind. The order matters: cell 0 is the ID button that
        ' raises KBKeywordID_Click, and cell 1 holds the keyword text that DataGrid1_Click reads.
        DataGrid1.Columns.Clear()
        Dim EditColumn As New ButtonColumn()


        EditColumn.HeaderText = Application.Item(Session.Item("Language") & " KBKeywordID")
        EditColumn.DataTextField = "KBKeywordID"
        EditColumn.CommandName = "KBKeywordID_Click"
        EditColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        EditColumn.ItemStyle.Width = Unit.Pixel(10)
        DataGrid1.Columns.Add(EditColumn)
        BoundColumn = New System.Web.UI.WebControls.BoundColumn
        BoundColumn.HeaderText = Application.Item(Session.Item("Language") & " KBKeyword")
        BoundColumn.DataField = "KBKeyword"
        BoundColumn.ItemStyle.Width = Unit.Pixel(300)
        DataGrid1.Columns.Add(BoundColumn)
        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()
        Dim StartNumber, EndNumber As Integer
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the session search criteria start with "1=2", the no-results text is left blank
            ' instead of showing "No Search Results".
            If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' Assumes ten rows per page. On page index 2, StartNumber = 3*10-9 = 21; with 4 items
            ' on that page, EndNumber = 24. RecCount supplies the total shown after "Of".
            StartNumber = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            EndNumber = StartNumber + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & StartNumber & "-" & EndNumber & " " & Application.Item(Session.Item("Language") & " Of") & " " & RecCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        MySqlAdapter.Dispose()
        objBizLogic = Nothing
Err_Proc:
    End Sub

    ''' <summary>
    ''' The first click only asks for confirmation. The delete itself happens in KBYesButton_Click,
    ''' and KBNoButton_Click restores the button.
    ''' </summary>
    Private Sub DeleteKeyword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteKeyword.Click
        DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        DeleteKeyword.Enabled = False
        KBYesButton.Enabled = True
        KBNoButton.Enabled = True
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Proc:
    End Sub

    ''' <summary>
    ''' Reads the Status column for the login from Agents and, if no row is found there, from
    ''' LDAPLogin. The result is False when neither table has a row or the status is "Logged Out". A
    ''' null status counts as logged out in Agents but as logged in for LDAPLogin. A trapped error
    ''' returns False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim objBizLogic As Object
        Dim StatusRS As ADODB.Recordset
        Dim FormattedLogin As String
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        FormattedLogin = Replace(Session.Item("LoginID"), "'", "''")
        objBizLogic = CreateObject("EasyAccess.biz")
        StatusRS = objBizLogic.EAGet("Agents", "Status", "AgentID ='" & FormattedLogin & "'", 1, "AgentID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If StatusRS.EOF Then
            StillLoggedIn = False
            StatusRS.Close()
            objBizLogic = Nothing
            objBizLogic = CreateObject("EasyAccess.biz")
            StatusRS = objBizLogic.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & FormattedLogin & "'", 1, "LDAPLoginID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If StatusRS.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(StatusRS.Fields("Status").Value) AndAlso StatusRS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            StatusRS.MoveFirst()
            If IsDBNull(StatusRS.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf StatusRS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        StatusRS.Close()
        objBizLogic = Nothing
Err_Proc:
    End Function

    ''' <summary>
    ''' Only the plain "Contact" login type goes to the contact profile page; every other type,
    ''' LDAP-Contact included, goes to ChangeProfile.aspx.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        Response.Redirect("ChangePassword.aspx")
Err_Proc:
    End Sub

    ''' <summary>
    ''' Sets the OpenIncidentRedirect flag to "True" in session, then sends contacts to the contact
    ''' search page and everyone else to the agent search page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Sets Priority1Redirect to "True" and OpenIncidentRedirect to "False" for the search page, so
    ''' that a flag left by LinkButton2 does not carry over.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
Err_Proc:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    ''' <summary>
    ''' The target console page is whatever address was stored in session under ConsolePage.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("KnowledgebaseAssociations.aspx")
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        SaveDirtyData()
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseAttachments.aspx")
    End Sub

    Private Sub KBYesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KBYesButton.Click
        Dim objBizLogic As Object
        Dim rtn
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        ' Deletion needs both an entry being viewed and a highlighted row; either one can be
        ' missing after paging or Clear removes the session keys.
        If Session.Item("RecordLockKBID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be viewing a Knowledgebase in order to delete keywords.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Session.Item("HighlightedKeywordID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a Keyword to delete.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not CheckPermissions(Session.Item("LoginID"), "Delete", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have Incident Delete permission, and cannot delete a Keyword.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        objBizLogic = CreateObject("EasyAccess.biz")
        ' The filter matches the entry ID, the keyword's key and its decoded text together, so
        ' only the row the user picked is removed.
        rtn = objBizLogic.EADelete("KnowledgeBaseKeyWords", "KBID = " & Session.Item("RecordLockKBID") & " And KBKeywordID = " & Session.Item("HighlightedKeywordDBID") & " And KBKeyWord = '" & Replace(Session.Item("HighlightedKeyword"), "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        objBizLogic = Nothing
        Session.Remove("HighlightedKeywordDBID")
        Session.Remove("HighlightedKeyword")
        Session.Remove("HighlightedKeywordID")
        ' The selection is cleared and the grid goes back to page 0, because the deleted row might
        ' have been the only one on the current page. The index is stored as 0 rather than
        ' removed.
        Session.Remove("KnowledgebaseKeywordsPageIndex")
        Session.Add("KnowledgebaseKeywordsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        ClearDirtyData()
        Response.Redirect("KnowledgebaseKeywords.aspx")
Err_Proc:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation: the caption returns to "Delete Keyword" and the Yes and No buttons
    ''' are disabled again.
    ''' </summary>
    Private Sub KBNoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KBNoButton.Click
        DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Delete Keyword")
        DeleteKeyword.Enabled = True
        KBYesButton.Enabled = False
        KBNoButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Stores the keyword box text in session before navigating away. Errors are ignored, so a
    ''' failure simply leaves nothing saved.
    ''' </summary>
    Public Sub SaveDirtyData()
        On Error Resume Next
        If Not IsNothing(Resolution.Text) Then
            Session.Remove("KnowledgebaseKeyword")
            Session.Add("KnowledgebaseKeyword", KeywordSearchList.Text)
        End If
    End Sub

    ''' <summary>
    ''' Refills the keyword box from session; Page_Load calls this only on the first request, so
    ''' text the user has just posted is not overwritten.
    ''' </summary>
    Public Sub RestoreDirtyData()
        On Error Resume Next
        If Not IsNothing(Session.Item("KnowledgebaseKeyword")) Then
            KeywordSearchList.Text = Session.Item("KnowledgebaseKeyword")
        End If
    End Sub

    Public Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("KnowledgebaseKeyword")
    End Sub

    ''' <summary>
    ''' Resets the box, the confirmation buttons, the page index and the selection, then rebinds the
    ''' grid at page 0 and drops any saved keyword text.
    ''' </summary>
    Private Sub ClearKeywords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearKeywords.Click
        KeywordSearchList.Text = ""
        DeleteKeyword.Text = Application.Item(Session.Item("Language") & " Delete Keyword")
        DeleteKeyword.Enabled = True
        KBYesButton.Enabled = False
        KBNoButton.Enabled = False
        Session.Remove("KnowledgebaseKeywordsPageIndex")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("KnowledgebaseKeyword")
        Session.Remove("HighlightedKeywordID")
        BindData()
        ClearDirtyData()
    End Sub

    ''' <summary>
    ''' Contacts return to their console page; every other login type returns to the incident page.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' The order matters: the permission check runs first, and a user without read permission
    ''' leaves before any data is bound. The page index must be restored before BindData, and the
    ''' highlight applied after it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Proc
        'Put user code to initialize the page here
        ErrorMessage.Text = ""
        ' A stored locale ID other than 0 is applied to the session, which affects
        ' culture-dependent formatting.
        If Not IsNothing(Session.Item("LCID")) Then
            If Session.Item("LCID") <> 0 Then
                Session.LCID = CInt(Session.Item("LCID"))
            End If
        End If
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do no have permission to view the Knowledgebase.  "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNothing(Session.Item("RecordLockKBID")) Then
            KnowledgebaseKeywordsLabel.Text = Application.Item(Session.Item("Language") & " Keywords for Knowledgebase") & " " & Session.Item("RecordLockKBID")
        End If
        If Not Page.IsPostBack Then
            LoadTooltips()
        End If
        If Session.Item("Language") <> "English" Then
            Translate()
        End If

        ' DataBind uses CurrentPageIndex, so the saved page has to be set before BindData runs.
        If Not IsNothing(Session.Item("KnowledgebaseKeywordsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("KnowledgebaseKeywordsPageIndex")
        End If
        BindData()
        ' SelectedItem exists only after the grid has been bound. The stored index is the row's
        ' position within the current page, so it is valid only for the page on which it was
        ' picked.
        If Not IsNothing(Session.Item("HighlightedKeywordID")) Then
            DataGrid1.SelectedIndex = Session.Item("HighlightedKeywordID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeleteKeyword.Enabled = True
        End If
        ' Restores saved text only on the first request, after a return from another knowledgebase
        ' page.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If
Err_Proc:
    End Sub

End Class
