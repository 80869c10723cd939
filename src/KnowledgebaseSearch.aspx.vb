Option Strict Off
Imports System.Web.UI.WebControls

Public Class KnowledgebaseSearch
    Inherits System.Web.UI.Page
    
    Protected WithEvents Status As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Statusdropdownlist As System.Web.UI.WebControls.DropDownList
    Protected WithEvents QuickSearch As System.Web.UI.WebControls.Button
    Protected WithEvents QuickSearchLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents AdvancedSearchCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortBy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SortOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrderLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveSrchCheckBox As System.Web.UI.WebControls.CheckBox
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents KBSearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents KnowledgebaseButton As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    Protected WithEvents Keywords As System.Web.UI.WebControls.Button
    Protected WithEvents Tier1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier1Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier4Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier2Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents KeywordsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents KBDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Summary As System.Web.UI.WebControls.TextBox
    Protected WithEvents SummaryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ResolutionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ResolutionList As System.Web.UI.WebControls.TextBox
    Protected WithEvents Details As System.Web.UI.WebControls.TextBox
    Protected WithEvents DetailsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents KeywordSearchList As System.Web.UI.WebControls.TextBox
    Protected WithEvents LogicalOperator As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents NotOperator As System.Web.UI.WebControls.CheckBox
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents Tier3Label As System.Web.UI.WebControls.Label
    Protected WithEvents KBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents SearchType As System.Web.UI.WebControls.RadioButtonList

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
   
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim IncidentSQLWhere As String

        'If tracing is disabled error trapping will be enabled.  Useful information is posted on screen when an error occurs.  If tracing is turned on, then error trapping is disabled and the ASP.net error is passed to the user.  The ASP.net errors are meaningless to the user but helps in troubleshooting by showing exactly which line of code caused the error.
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        ErrorMessage.Text = ""
        Dim BizObj As Object
        Dim SQLWhere As String
        Dim ConfigurationSettings As ADODB.Recordset
        Dim cookie As System.Web.HttpCookie
        Dim cookieGet As System.Web.HttpCookie

        ' Setting the  language
        If Not IsNothing(Session.Item("LCID")) Then
            If Session.Item("LCID") <> 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If
        
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Session.Item("LoginType") <> "Contact" And _
        Session.Item("LoginType") <> "Agent" And _
        Session.Item("LoginType") <> "LDAP-Agent" And _
        Session.Item("LoginType") <> "LDAP-Contact" Then
            If Not StillLoggedIn() Then
                Response.Redirect("Login.aspx")
            End If
        End If


        If Not Page.IsPostBack Then
            ' Setup Hover Text for items
            LoadToolTip()
        End If

        If Not IsNothing(Session.Item("RecordLockIncidentID")) Then
            GoBack.Visible = True
            GoBack.Text = Application.Item(Session.Item("Language") & " Back to Incident") & " " & Session.Item("RecordLockIncidentID")
        End If

        ConfigurationSettings = New ADODB.Recordset
        
        'if we have not previously loaded the Status options then load them.
        If Statusdropdownlist.Items.Count < 1 Then
            Statusdropdownlist.Items.Add(" ")
            BizObj = CreateObject("EasyAccess.biz")
            ConfigurationSettings = BizObj.getKBStatusList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If ConfigurationSettings.EOF = False Then
                ConfigurationSettings.MoveFirst()
            End If
            While ConfigurationSettings.EOF = False
                'populate status dropdownlist
                Statusdropdownlist.Items.Add(ConfigurationSettings("KBStatus").Value)
                ConfigurationSettings.MoveNext()
            End While
            ConfigurationSettings.Close()
            BizObj = Nothing
        End If
        
        'if we have not previously loaded the sort options then load them.
        If SortBy.Items.Count < 1 Then
            SortBy.Items.Add("KBID")
            SortBy.Items.Add("KBStatus")
            SortBy.SelectedIndex = 0
            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        If Tier1.Items.Count < 1 Then
            Tier1.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.
            BizObj = CreateObject("EasyAccess.biz")
            'This function call to the COM object will return an ADO recordset filled with the Products.
            ConfigurationSettings = BizObj.getProductlist("Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            'Now set the sort of the ADO recordset and then add a new dim choice to the dropdown for each row in the recordset.
            ConfigurationSettings.Sort = "Product Asc"
            If ConfigurationSettings.EOF = False Then
                ConfigurationSettings.MoveFirst()
            End If

            While ConfigurationSettings.EOF = False
                Tier1.Items.Add(ConfigurationSettings("Product").Value)
                ConfigurationSettings.MoveNext()
            End While

            ConfigurationSettings.Close()
            BizObj = Nothing

        End If

        If Tier2.Items.Count < 1 Then Tier2.Items.Add(" ")
        If Tier3.Items.Count < 1 Then Tier3.Items.Add(" ")
        If Tier4.Items.Count < 1 Then Tier4.Items.Add(" ")

        'determines whether the search parameters should be saved from search to search.
        'This decision is made via a checkbox.
        'The values are saved in the "saveSrchInfo" cookie.
        If IsPostBack = True Then 'if the page is posting back from itself
            cookie = Request.Cookies("EAKBSrchInfo")
            If SaveSrchCheckBox.Checked Then 'if the save parameters checkbox is checked
                'if there is no cookie named "EAKBSrchInfo" then we have to create a new one.
                'Else we just need to modify the previously saved cookie
                If cookie Is Nothing Then
                    'Need to create a cookie.
                    cookie = New System.Web.HttpCookie("EAKBSrchInfo") 'create a new cookie
                    If Not (IsNothing(Statusdropdownlist.SelectedItem.Value)) And (Trim(Statusdropdownlist.SelectedItem.Value) <> "") Then
                        cookie.Values.Add("KBStatus", Statusdropdownlist.SelectedItem.Value)
                    End If
                    If Not (IsNothing(AdvancedSearchCriteria.Text)) And (Trim(AdvancedSearchCriteria.Text) <> "") Then
                        cookie.Values.Add("KBAdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    cookie.Values.Add("KBSortBy", Me.SortBy.SelectedIndex)
                    cookie.Values.Add("KBSortOrder", Me.SortOrder.SelectedIndex)
                    cookie.Expires = Date.MaxValue
                    Response.Cookies.Add(cookie)
                Else
                    'just update the cookie to current values
                    If IsNothing(Statusdropdownlist.SelectedItem.Value) Or Trim(Statusdropdownlist.SelectedItem.Value) = "" Then
                        cookie.Values.Remove("KBStatus")
                    Else
                        cookie.Values.Set("KBStatus", Statusdropdownlist.SelectedItem.Value)
                    End If
                    If IsNothing(AdvancedSearchCriteria.Text) Or Trim(AdvancedSearchCriteria.Text) = "" Then
                        cookie.Values.Remove("KBAdvCriteria")
                    Else
                        cookie.Values.Set("KBAdvCriteria", AdvancedSearchCriteria.Text)
                    End If
                    cookie.Values.Set("KBSortBy", Me.SortBy.SelectedIndex)
                    cookie.Values.Set("KBSortOrder", Me.SortOrder.SelectedIndex)
                    cookie.Expires = Date.MaxValue
                    Response.Cookies.Set(cookie)
                End If
            Else 'search parameters not to be saved, check if cookie exists first
                If cookie Is Nothing Then
                Else
                    cookie.Expires = Now
                    Response.Cookies.Set(cookie)
                End If
            End If
        Else 'handles the loading of the page from menu
            If Session.Item("KBGoneOut") = "True" Then ' if we are comming back from a non-postback (see sub GoneOut)
                'restores all the variables from the previous page that are saved in Session VRs
                Statusdropdownlist.SelectedIndex = Statusdropdownlist.Items.IndexOf(Statusdropdownlist.Items.FindByValue(Session.Item("Status")))
                AdvancedSearchCriteria.Text = Session.Item("Advanced")
                SortBy.SelectedIndex = Session.Item("SortBy")
                SortOrder.SelectedIndex = Session.Item("SortOrder")
                SaveSrchCheckBox.Checked = Session.Item("KBSaveSrch")
                DataGrid1.CurrentPageIndex = Session.Item("KBPageNum")
            Else 'first time page has been run for the user's login session
                cookieGet = Request.Cookies("EAKBSrchInfo")
                'if page is coming from a not-postback and cookie HAS been previously created
                If Not cookieGet Is Nothing Then
                    SaveSrchCheckBox.Checked = True
                    If Not (cookieGet.Values("KBStatus") Is Nothing) And (Trim(cookieGet.Values("KBStatus")) <> "") Then
                        Statusdropdownlist.SelectedIndex = Statusdropdownlist.Items.IndexOf(Statusdropdownlist.Items.FindByValue(cookieGet.Values("KBStatus")))
                    End If
                    If Not (cookieGet.Values("KBAdvCriteria") Is Nothing) And (Trim(cookieGet.Values("KBAdvCriteria")) <> "") Then
                        AdvancedSearchCriteria.Text = cookieGet.Values("KBAdvCriteria")
                    End If
                    SortBy.SelectedIndex = cookieGet.Values("KBSortBy")
                    SortOrder.SelectedIndex = cookieGet.Values("KBSortOrder")
                Else
                    'if page is coming from a not postback and no cookies have been previously created by the user, then by default.
                    SaveSrchCheckBox.Checked = False
                End If
            End If
        End If

        'SQLWhere is a var to hold the SQLWhereClause that we will build based on the criteria
        SQLWhere = ""
        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If SQLWhere = "" Then
                SQLWhere = "Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                SQLWhere = SQLWhere & " And Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        'Note that if the user has entered a date into the Incident Date Field, then we need to make
        'sure that what they entered is a valid date.  Note that it is never required to enter a date into
        'any field in a search, so if there is no date in the Incident date field it is not an error.
        
        'make sure Incident date is correct date/time format
        If KBDate.Text <> "" Then
            If Not IsNothing(KBDate) Then
                If Not IsDate(KBDate.Text) And KBDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The KB Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            Dim KBDateString As String
            If IsNothing(KBDate) Then
                KBDateString = "1990-01-01 23:59:59:"
            ElseIf KBDate.Text = "" Then
                KBDateString = "1990-01-01 23:59:59"
            Else
                KBDateString = KBDate.Text
            End If

            'assign value in textbox into a *temp* var.
            Dim WorkDateTime1 As Date
            WorkDateTime1 = CDate(KBDateString)
            Dim WorkDateTime1String As String
            WorkDateTime1String = Year(WorkDateTime1) & "-" & Month(WorkDateTime1) & "-" & Day(WorkDateTime1) & " 00:00:01"
            KBDateString = WorkDateTime1String
        End If

        'if advanced search exists, then add the advanced search portion to the where clause
        'Note that this is always stored in the KBAdvanced VR so we can get it every time a page comes in
        If Not IsNothing(AdvancedSearchCriteria.Text) And (Trim(AdvancedSearchCriteria.Text) <> "") Then
            If Len(SQLWhere) < 1 Then
                SQLWhere = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                SQLWhere = SQLWhere & " And (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        If Session.Item("JustLoggedIn") = "True" Then ' handles the first time page is loaded by the user in a session.
            If SQLWhere = "" AndAlso Session.Item("KBGoneOut") = "True" Then
            End If
            Session.Remove("JustLoggedIn")
            Session.Add("JustLoggedIn", "False")
            Session.Remove("KBgbl_SortByField") 'reset our global sort VRs to blank so we know next time to set sort back to default.
            Session.Add("KBgbl_SortByField", "")
            Session.Remove("KBgbl_SortByOrder")
            Session.Add("KBgbl_SortByOrder", SortOrder.SelectedItem.Text)
        Else
            If SQLWhere = "" Then SQLWhere = "1=1" 'handles if no search criteria given, 1=1 is always true, so all records get returned
        End If

        If Session.Item("LoginType") = "Contact" Then
            'if the login type is Contact then restrict the SQL WHEREClause to only those assigned to the Contact only
            If Len(SQLWhere) < 1 Then
                SQLWhere = "ContactID = '" & Replace(CStr(Session.Item("LoginID")), "'", "''") & "'"
            Else
                SQLWhere = SQLWhere & " And ContactID = '" & Replace(CStr(Session.Item("LoginID")), "'", "''") & "'"
            End If
        End If
        
        Session.Remove("KBGoneOut")
        Session.Add("KBGoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        'Call this function to set the LoginView according to the user's permission settings so that they only see what they are allowed to.
        SetLoginView()

        If Not Page.IsPostBack Then
            'keep track of the LastPage user appeared on before we redirect so we can get back to this page correctly.  The page will determine that no postback is occuring, and will automatically go to the GoneOut sub
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        If IsNothing(Session.Item("RecordLockKBID")) Then
            Resolution.Enabled = False
            Attachments.Enabled = False
            Associations.Enabled = False
            Keywords.Enabled = False
        Else
            Resolution.Enabled = True
            Attachments.Enabled = True
            Associations.Enabled = True
            Keywords.Enabled = True
        End If

        If Session.Item("KBIncidentSearch") = "True" Then
            Session.Remove("KBIncidentSearch")
            'Create a key value Where clause that looks at the incident/call record at the fields shown below to get the KBs that match it.
            'Popluate the where clause here instead of in the sub since this is done only once when the user first comes to this KB page from Incident.
            If Not IsNothing(Session.Item("KBSearchTier1")) Then
                IncidentSQLWhere = "KBProduct = '" & Replace(Session.Item("KBSearchTier1"), "'", "''") & "'"
                Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(Session.Item("KBSearchTier1")))
            End If
            If Not IsNothing(Session.Item("KBSearchTier2")) Then
                If Len(IncidentSQLWhere) < 1 Then
                    IncidentSQLWhere = "KBVersion = '" & Replace(Session.Item("KBSearchTier2"), "'", "''") & "'"
                Else
                    IncidentSQLWhere = IncidentSQLWhere & "  And KBVersion = '" & Replace(Session.Item("KBSearchTier2"), "'", "''") & "'"
                    Tier2.SelectedIndex = 0
                    Tier2.SelectedItem.Text = Session.Item("KBSearchTier2")
                End If
            End If
            If Not IsNothing(Session.Item("KBSearchTier3")) Then
                If Len(IncidentSQLWhere) < 1 Then
                    IncidentSQLWhere = "KBPlatform = '" & Replace(Session.Item("KBSearchTier3"), "'", "''") & "'"
                Else
                    IncidentSQLWhere = IncidentSQLWhere & "  And KBPlatform = '" & Replace(Session.Item("KBSearchTier3"), "'", "''") & "'"
                    Tier3.SelectedIndex = 0
                    Tier3.SelectedItem.Text = Session.Item("KBSearchTier3")
                End If
            End If
            If Not IsNothing(Session.Item("KBSearchTier4")) Then
                If Len(IncidentSQLWhere) < 1 Then
                    IncidentSQLWhere = "KBDB = '" & Replace(Session.Item("KBSearchTier4"), "'", "''") & "'"
                Else
                    IncidentSQLWhere = IncidentSQLWhere & "  And KBDB = '" & Replace(Session.Item("KBSearchTier4"), "'", "''") & "'"
                    Tier4.SelectedIndex = 0
                    Tier4.SelectedItem.Text = Session.Item("KBSearchTier4")
                End If
            End If
            Session.Remove("KBSearchCriteriaString")
            Session.Add("KBSearchCriteriaString", IncidentSQLWhere)
        End If

        If InStr(UCase(AdvancedSearchCriteria.Text), "DELETE") <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        BindData()
        If Session.Item("Language") <> "English" Then
            Translate()
        End If
        Exit Sub
UnexpectedError:
        ShowUnexpectedError(Err.Description)
    End Sub

    Private Sub ShowUnexpectedError(ByVal Description As String)
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Exit Sub
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Translate()
        QuickSearchLabel.Text = Application.Item(Session.Item("Language") & " Knowledgebase Search")
        KBSearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        KnowledgebaseButton.Text = Application.Item(Session.Item("Language") & " Knowledgebase")
        Keywords.Text = Application.Item(Session.Item("Language") & " Keywords")
        Resolution.Text = Application.Item(Session.Item("Language") & " Resolution")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        KBIDLabel.Text = Application.Item(Session.Item("Language") & " KB ID")
        Tier1Label.Text = Application.Item(Session.Item("Language") & " Tier 1")
        Tier2Label.Text = Application.Item(Session.Item("Language") & " Tier 2")
        Tier3Label.Text = Application.Item(Session.Item("Language") & " Tier 3")
        Tier4Label.Text = Application.Item(Session.Item("Language") & " Tier 4")
        StatusLabel1.Text = Application.Item(Session.Item("Language") & " Status")
        SortByLabel.Text = Application.Item(Session.Item("Language") & " Sort By")
        SortOrderLabel.Text = Application.Item(Session.Item("Language") & " Sort Order")
        KBDateLabel.Text = Application.Item(Session.Item("Language") & " KB Date")
        KeywordsLabel.Text = Application.Item(Session.Item("Language") & " Keywords")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        SummaryLabel.Text = Application.Item(Session.Item("Language") & " Summary")
        DetailsLabel.Text = Application.Item(Session.Item("Language") & " Details")
        ResolutionLabel.Text = Application.Item(Session.Item("Language") & " Resolution")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " FreeForm SQL") 'change to FreeForm SQL here "Advanced Search Criteria"
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        QuickSearch.Text = Application.Item(Session.Item("Language") & " Search")
        ClearButton.Text = Application.Item(Session.Item("Language") & " Clear")
        LogicalOperator.Items(0).Text = Application.Item(Session.Item("Language") & " And")
        LogicalOperator.Items(1).Text = Application.Item(Session.Item("Language") & " Or")
        NotOperator.Text = Application.Item(Session.Item("Language") & " Not")
        SearchType.Items(0).Text = Application.Item(Session.Item("Language") & " Exact Phrase")
        SearchType.Items(1).Text = Application.Item(Session.Item("Language") & " Any Word")
    End Sub

    Private Sub LoadToolTip()
        If Session.Item("Language") = "English" Then
            Statusdropdownlist.ToolTip = "Please select the Status"
            QuickSearch.ToolTip = "Click here to perform the Search"
            AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            SortBy.ToolTip = "Select which field the Search Results will sort by"
            SortByLabel.ToolTip = "Select which field the Search Results will sort by"
            SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            SortOrderLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
            StatusLabel1.ToolTip = "Please select the Status to search for"
            SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            DataGrid1.ToolTip = "Click on a Knowledgebase ID to go to Entry"
        End If
    End Sub

    Private Sub KnowledgeBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GoneOut()
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        AdvancedSearchCriteria.Text = ""
        Statusdropdownlist.SelectedIndex = 0
        Statusdropdownlist.SelectedItem.Text = ""
        Statusdropdownlist.SelectedItem.Value = ""
        SaveSrchCheckBox.Checked = False
        SortBy.SelectedIndex = 0
        SortOrder.SelectedIndex = 0
        KBDate.Text = ""
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        KBID.Text = ""

        KeywordSearchList.Text = ""
        NotOperator.Checked = False
        Summary.Text = ""
        Details.Text = ""
        ResolutionList.Text = ""
        ErrorMessage.Text = ""
        AdvancedSearchCriteria.Text = ""

        Dim ConfigurationSettings As ADODB.Recordset
        Dim BizObj As Object
        ConfigurationSettings = New ADODB.Recordset
        ' Repopulate the Product DD
        Tier1.Items.Clear()
        Tier1.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.
        BizObj = CreateObject("EasyAccess.biz")
        ConfigurationSettings = BizObj.getProductlist("Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ConfigurationSettings.EOF = False Then
            ConfigurationSettings.MoveFirst()
        End If

        While ConfigurationSettings.EOF = False
            Tier1.Items.Add(ConfigurationSettings("Product").Value)
            ConfigurationSettings.MoveNext()
        End While

        ConfigurationSettings.Close()
        BizObj = Nothing

        Tier2.Items.Clear()
        Tier2.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        Tier3.Items.Clear()
        Tier3.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        Tier4.Items.Clear()
        Tier4.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        Session.Remove("KnowledgebaseSearchDatagridPage")
        Session.Remove("KBSearchCriteriaString")
        Response.Redirect("KnowledgebaseSearch.aspx")
        Exit Sub
UnexpectedError:
    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError
        Dim BizObject As Object

        'When an LDAP Agent logs in their ID is in fact the LDAP_Login_Database ID.  So we have to implement this workaround to ensure permissions are checked correctly.
        If Session.Item("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session.Item("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        BizObject = CreateObject("EasyAccess.biz")
        CheckPermissions = BizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        BizObject = Nothing
        Exit Function

UnexpectedError:
    End Function

    Public Function SetLoginView()
        'This function will check permissions and based on what KB modules the user has permission to use.
        'CUSTOMIZATIONS NOT SUPPORTED
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError
        CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident")
        Exit Function
UnexpectedError:
    End Function

    Public Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        'Whenever a particular column is sorted, this subroutine checks whether the sort column is the 
        'same column being sorted, if it is then it means the user pressed the column header in order to Ascending or Descending sort the
        'datagrid.  The sort column is stored in the Session.Item("KnowledgebaseSearchSortColumn") variable.
        'If it is the same column then it checks the value in the Session.Item("KnowledgebaseSearchSortOrder") VR to see if it is Desc or Asc and then changes it to the opposite value.
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError
        'the Session.Item("KnowledgebaseSearchSortColumnNumber") tells which column to highlight after the datagrid is sorted.
        If Session.Item("KnowledgebaseSearchSortColumn") = e.SortExpression Then
            'If the currently selected sort column is the same as the column clicked on, then flip the sort order
            If Session.Item("KnowledgebaseSearchSortOrder") = "Desc" Then
                Session.Remove("KnowledgebaseSearchSortOrder")
                Session.Add("KnowledgebaseSearchSortOrder", "Asc")
            Else
                Session.Remove("KnowledgebaseSearchSortOrder")
                Session.Add("KnowledgebaseSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("KnowledgebaseSearchSortColumn")
        Session.Add("KnowledgebaseSearchSortColumn", e.SortExpression)
        Session.Remove("KnowledgebaseSearchSortColumnNumber")
        'if this Session Var = these values then we want to highlight this column.  (The column with this css class as its value is the one highlighted when the datagrid is sorted.)
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBID" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 0)
        End If
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBStatus" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 1)
        End If
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBProduct" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 3)
        End If
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBVersion" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 4)
        End If
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBPlatform" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 5)
        End If
        If Session.Item("KnowledgebaseSearchSortColumn") = "KBDB" Then
            Session.Add("KnowledgebaseSearchSortColumnNumber", 6)
        End If
        BindData()
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'this function and its attributes in the aspx/html of the datagrid will keep track of which search results page the user is currently on.
        'KnowledgebaseSearchDatagridPage sets these variables to be read by the GoneOut sub amongst other things
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("KnowledgebaseSearchDatagridPage") ' set new page number
        Session.Add("KnowledgebaseSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
        Exit Sub
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "KBID_Click" Then
            Dim KBID As String

            GoneOut()
            'get id of the row clicked
            KBID = DataGrid1.DataKeys(e.Item.ItemIndex)
            e.Item.BackColor = System.Drawing.Color.Gray
            e.Item.ForeColor = System.Drawing.Color.White
            ClearDirtyData()
            Session.Remove("HighlightedKBID")
            Session.Add("HighlightedKBID", e.Item.ItemIndex)
            Session.Remove("RecordLockKBID")
            Session.Add("RecordLockKBID", KBID)
            Response.Redirect("Knowledgebase.aspx")
        End If
    End Sub

    Public Sub BindData()

        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        Dim DS As DataSet
        DS = New DataSet

        Dim col0 As ButtonColumn ' This is the first column, it uses a special class called ButtonColumn
        Dim col1 As BoundColumn ' create some bound columns to add to the datagrid
        Dim col2 As BoundColumn
        Dim col3 As BoundColumn
        Dim col4 As BoundColumn
        Dim col5 As BoundColumn
        Dim col6 As BoundColumn
        Dim SortDirection As Object
        Dim SQLWhereClause As String
        Dim numRecords As Object
        Dim BizObj As Object

        'If we returned from the KB via GoneOut, then use the WHERE caluse that was saved in the VR, else create a default where caluse
        If Not IsNothing(Session.Item("KBSearchCriteriaString")) Then
            SQLWhereClause = Session.Item("KBSearchCriteriaString")
        Else
            SQLWhereClause = "1=2"
        End If
        'SortBy.SelectedItem.text gives us the SortBy column that the user selects.
        Dim SortBycolumn As String
        SortBycolumn = SortBy.SelectedItem.Text

        'This gives us the sort order, descending or ascending, from the pulldown menu.
        If SortOrder.SelectedItem.Text = "Descending" Then
            SortDirection = "Desc"
        End If
        If SortOrder.SelectedItem.Text = "Ascending" Then
            SortDirection = "Asc"
        End If

        If IsNothing(Session.Item("KnowledgebaseSearchSortOrder")) Then
            'If the VR has never been set before, that means we need to initialize it to a default setting
            Session.Add("KnowledgebaseSearchSortOrder", "Desc")
        End If

        If IsNothing(Session.Item("KnowledgebaseSearchSortColumn")) Then
            'If the VR has never been set before, that means we need to initialize it to a default setting
            Session.Add("KnowledgebaseSearchSortColumn", "KBID")
        End If

        If IsNothing(Session.Item("KnowledgebaseSearchSortColumnNumber")) Then
            'If the VR has never been set before, that means we need to initialize it to a default setting
            Session.Add("KnowledgebaseSearchSortColumnNumber", 0)
        End If

        If Not IsNothing(Session.Item("KnowledgebaseSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session.Item("KnowledgebaseSearchDatagridPage")
        End If

        'The bizClass.NET is a DLL file that must be registered and can be viewed via Component Services under My Computer.
        BizObj = CreateObject("BizClass.NET")

        'if user is a contact only selects contact visible incidents.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            'SELECT FROM WHERE [sql criteria] ORDER BY [string]
            'F1 = first field, order, F2 = max number of records to return 
            'F3 = WHERE clause, F4 = what the 1-2 sortcol and sort asc/desc.
            DS = BizObj.EAGet("KnowledgeBase", "*", "(" & SQLWhereClause & ") And KBStatus <> 'Internal' and KBStatus <> 'Proposed'", 200, Session.Item("KnowledgebaseSearchSortColumn") & " " & Session.Item("KnowledgebaseSearchSortOrder"), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        Else
            'if user is an agent, can select all incidents and not just contact visible ones.
            DS = BizObj.EAGet("KnowledgeBase", "*", SQLWhereClause, 200, Session.Item("KnowledgebaseSearchSortColumn") & " " & Session.Item("KnowledgebaseSearchSortOrder"), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        End If

        numRecords = DS.Tables(0).Rows.Count

        DataGrid1.Columns.Clear()

        col0 = New ButtonColumn
        'The HeaderText is the text displayed in the datagrid's column header.
        col0.HeaderText = Application.Item(Session.Item("Language") & " ID")
        'The DataTextField is the field in the dataset that is bound to the column.
        col0.DataTextField = "KBID"
        'The SortExpression is the actual database column that is used when doing the ORDER BY sql clause.
        'For this column, it is the same as the DataTextField column.
        col0.SortExpression = "KBID"
        col0.CommandName = "KBID_Click"
        col0.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(col0)

        col2 = New BoundColumn

        col2.HeaderText = Application.Item(Session.Item("Language") & " Status")
        col2.DataField = "KBStatus"
        col2.SortExpression = "KBStatus"
        DataGrid1.Columns.Add(col2)

        col1 = New BoundColumn
        col1.HeaderText = Application.Item(Session.Item("Language") & " Summary")
        col1.DataField = "KBSummary"
        DataGrid1.Columns.Add(col1)

        col3 = New BoundColumn
        col3.HeaderText = Application.Item(Session.Item("Language") & " Tier 1")
        col3.DataField = "KBProduct"
        col3.SortExpression = "KBProduct"
        DataGrid1.Columns.Add(col3)

        col4 = New BoundColumn
        col4.HeaderText = Application.Item(Session.Item("Language") & " Tier 2")
        col4.DataField = "KBVersion"
        col4.SortExpression = "KBVersion"
        DataGrid1.Columns.Add(col4)

        col5 = New BoundColumn
        col5.HeaderText = Application.Item(Session.Item("Language") & " Tier 3")
        col5.DataField = "KBPlatform"
        col5.SortExpression = "KBPlatform"
        DataGrid1.Columns.Add(col5)

        col6 = New BoundColumn
        col6.HeaderText = Application.Item(Session.Item("Language") & " Tier 4")
        col6.DataField = "KBDB"
        col6.SortExpression = "KBDB"
        DataGrid1.Columns.Add(col6)

        DataGrid1.DataSource = DS.Tables(0)
        ' notice that we do not set the InitialSortExpression property , this is because the SortExpression
        'is automatically set to the first column when binding.  We could set it explictly if we wanted.
        DataGrid1.DataBind()

        If numRecords = 0 Then
            Session.Remove("SearchDatagridPage")
            Session.Add("SearchDatagridPage", 0)
        End If
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If SQLWhereClause = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session.Item("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim LowerBound As Integer
            Dim UpperBound As Integer
            LowerBound = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            UpperBound = LowerBound + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & LowerBound & "-" & UpperBound & " " & Application.Item(Session.Item("Language") & " Of") & " " & numRecords
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        DS.Dispose()
        BizObj = Nothing

        ' Setup the Selected Items
        If Not IsNothing(Session.Item("KnowledgebaseSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session.Item("KnowledgebaseSearchDatagridPage")
        End If
        DataGrid1.Columns(Session.Item("KnowledgebaseSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session.Item("KnowledgebaseSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro
        Exit Sub

UnexpectedError:
        ShowUnexpectedError(Err.Description)
    End Sub

    Public Sub GoneOut()
        'When the user clicks a link to go to another page, some variables need to be saved in order to bring back the same search results layout.

        Session.Remove("KBGoneOut")
        Session.Add("KBGoneOut", "True")

        ' CLEAR THE INCIDENT SEARCH CRITERIA, SINCE IT IS NOT UTILIZED HERE
        Session.Remove("IncidentId")
        Session.Remove("Priority")
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")

        'Saving the search field criteria to be brought back into the search screen after the datagrid is recreated.
        Session.Remove("Status")
        Session.Add("Status", Statusdropdownlist.SelectedItem.Value)
        Session.Remove("Sdate")
        Session.Add("KBdate", KBDate.Text)
        Session.Remove("Edate")
        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)
        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        Session.Remove("KBSaveSrch")
        Session.Add("KBSaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("KBPageNum")
        Session.Add("KBPageNum", DataGrid1.CurrentPageIndex)

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        Session.Abandon()
        Response.Redirect("Login.aspx")
UnexpectedError:
    End Sub

    Public Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError
        Dim CurrentUserID As String
        Dim BizObject As Object
        Dim AgentRecordset As ADODB.Recordset
        CurrentUserID = Replace(Session.Item("LoginID"), "'", "''")
        BizObject = CreateObject("EasyAccess.biz")
        AgentRecordset = BizObject.EAGet("Agents", "Status", "AgentID ='" & CurrentUserID & "'", 1, "AgentID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If AgentRecordset.EOF Then
            StillLoggedIn = False 'this user does not exist as a normal agent, so they are an LDAP Agent, or the administrator disabled their login.
            AgentRecordset.Close()
            BizObject = Nothing
            BizObject = CreateObject("EasyAccess.biz") 'redeclare so as to wipe out the last SubmitGetData
            AgentRecordset = BizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & CurrentUserID & "'", 1, "LDAPLoginID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If AgentRecordset.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(AgentRecordset("Status").Value) AndAlso AgentRecordset("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            AgentRecordset.MoveFirst()
            If IsDBNull(AgentRecordset("Status").Value) Then
                StillLoggedIn = False
            Else
                If AgentRecordset("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        AgentRecordset.Close()
        BizObject = Nothing
        Exit Function
UnexpectedError:
    End Function
  

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'Route to the user profile edit page based on login type
        If Session.Item("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session.Item("LoginType") = "Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        'Clear incident form
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        GoneOut()
        Response.Redirect("KnowledgebaseAttachments.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        GoneOut()
        Response.Redirect("KnowledgebaseAssociations.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub KnowledgebaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnowledgebaseButton.Click
        GoneOut()
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        GoneOut()
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub Keywords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Keywords.Click
        GoneOut()
        Response.Redirect("KnowledgebaseKeywords.aspx")
    End Sub

    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim SearchString As String
        Dim LogicalSearchString As String
        Dim SearchStringKeyWord As String
        Dim TestString As String
        Dim BuildString As String
        Dim BuildStringKeyWord As String
        Dim BuildResolutionString As String
        Dim StringResolution As String
        Dim DateCriteria As String
        Dim DateCriteriaString As String
        Dim KBDateString As String
        Dim WorkDateTime1String As String
        Dim BizObj As Object
        Dim x As Integer

        If InStr(UCase(AdvancedSearchCriteria.Text), "DELETE") <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not (IsNothing(AdvancedSearchCriteria.Text)) And (Trim(AdvancedSearchCriteria.Text) <> "") Then
            DateCriteriaString = AdvancedSearchCriteria.Text & " and 1=2"
            BizObj = CreateObject("EasyAccess.biz")
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse Not (BizObj.CheckCriteria("Knowledgebase", DateCriteriaString, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        
        'make sure Incident date is correct date/time format if a date entered.
        If Not IsDate(KBDate.Text) And KBDate.Text <> "" And Not (IsNothing(KBDate.Text)) Then
            NumFoundLabel.Text = ""
            PageLabel1.Text = ""
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The KB Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SearchString = ""
        LogicalSearchString = ""
        DateCriteria = ""
        TestString = ""
        SearchStringKeyWord = ""
        StringResolution = ""
        BuildString = ""
        BuildStringKeyWord = ""
        BuildResolutionString = ""

        If LogicalOperator.Items(0).Selected Then
            LogicalSearchString = " And"
        Else
            LogicalSearchString = "Or"
        End If
        If NotOperator.Checked Then
            SearchString = "Not "
            LogicalSearchString = LogicalSearchString & " Not "
            DateCriteria = "Not "
        Else
            SearchString = ""
            DateCriteria = ""
        End If
        If Tier1.SelectedItem.Text <> "-- All --" And Tier1.SelectedItem.Text <> " " Then
            SearchString = SearchString & " KBProduct = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "'"
        End If
        If Tier2.SelectedItem.Text <> "-- All --" And Tier2.SelectedItem.Text <> " " Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " KBVersion ='" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchString = SearchString & " KBVersion ='" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        If Tier3.SelectedItem.Text <> "-- All --" And Tier3.SelectedItem.Text <> " " Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " KBPlatform ='" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchString = SearchString & " KBPlatform ='" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        If Tier4.SelectedItem.Text <> "-- All --" And Tier4.SelectedItem.Text <> " " Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " KBDB ='" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchString = SearchString & " KBDB ='" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        If KBID.Text <> "" Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " KBID = " & Val(KBID.Text)
            Else
                SearchString = SearchString & " KBID = " & Val(KBID.Text)
            End If
        End If
        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " KBStatus ='" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchString = SearchString & " KBStatus ='" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Trim(KBDate.Text) <> "" Then
            'assign value in textbox into a *temp* var.
            KBDateString = KBDate.Text

            WorkDateTime1String = Year(KBDateString) & "-" & Month(KBDateString) & "-" & Day(KBDateString)

            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " " & LogicalSearchString & " (KBDate >= '" & WorkDateTime1String & "' And KBDate <= '" & WorkDateTime1String & " 23:59:59')"
            Else
                SearchString = DateCriteria & " (KBDate >= '" & WorkDateTime1String & "' And KBDate <= '" & WorkDateTime1String & " 23:59:59')"
            End If
        End If

        If SearchType.SelectedIndex = 0 Then
            If Summary.Text <> "" Then
                If Len(SearchString) > 1 And SearchString <> "Not " Then
                    SearchString = SearchString & " " & LogicalSearchString & " KBSummary Like '%" & Replace(Summary.Text, "'", "''") & "%'"
                Else
                    SearchString = SearchString & " KBSummary Like '%" & Replace(Summary.Text, "'", "''") & "%'"
                End If
            End If
        Else
            If Summary.Text <> "" Then
                'takes special characters out of the keyword search
                TestString = Replace(Summary.Text, "       ", " ")
                TestString = Replace(TestString, "      ", " ")
                TestString = Replace(TestString, "     ", " ")
                TestString = Replace(TestString, "    ", " ")
                TestString = Replace(TestString, "   ", " ")
                TestString = Replace(TestString, "  ", " ") & " "

                x = 1 'variable x is used as a counter so that the loop automatically does not get locked in a loop
                Do Until (Len(TestString) = 0 Or x = 255)
                    If Len(BuildString) = 0 Then
                        BuildString = " KBSummary Like '%" & Replace(Left(TestString, (InStr(TestString, " ") - 1)), "'", "''") & "%'"
                    Else
                        BuildString = BuildString & " or KBSummary Like '%" & Replace(Left(TestString, (InStr(TestString, " ") - 1)), "'", "''") & "%'"
                    End If
                    TestString = Mid(TestString, (InStr(TestString, " ") + 1))
                    'variable x is used as a counter so that the loop automatically does not get locked in a loop
                    'x will increment even if the user does not change any fields
                    x = x + 1
                Loop
                If Len(SearchString) = 0 Or SearchString = "Not " Then
                    SearchString = SearchString & " ( " & BuildString & " ) "
                Else
                    SearchString = SearchString & " " & LogicalSearchString & " ( " & BuildString & " ) "
                End If
            End If
        End If
        ' for Search Type
        If SearchType.SelectedIndex = 0 Then
            If ResolutionList.Text <> "" Then
                If Len(SearchString) > 1 And SearchString <> "Not " Then
                    SearchString = SearchString & " " & LogicalSearchString & " KBResolution Like '%" & Replace(ResolutionList.Text, "'", "''") & "%'"
                Else
                    SearchString = SearchString & " KBResolution Like '%" & Replace(ResolutionList.Text, "'", "''") & "%'"
                End If
            End If
        Else
            If ResolutionList.Text <> "" Then
                'takes special characters out of the keyword search
                StringResolution = Replace(ResolutionList.Text, "       ", " ")
                StringResolution = Replace(StringResolution, "      ", " ")
                StringResolution = Replace(StringResolution, "     ", " ")
                StringResolution = Replace(StringResolution, "    ", " ")
                StringResolution = Replace(StringResolution, "   ", " ")
                StringResolution = Replace(StringResolution, "  ", " ") & " "

                x = 1 'variable x is used as a counter so that the loop automatically does not get locked in a loop
                Do Until (Len(StringResolution) = 0 Or x = 255)
                    If Len(BuildResolutionString) = 0 Then
                        BuildResolutionString = " KBResolution Like '%" & Replace(Left(StringResolution, (InStr(StringResolution, " ") - 1)), "'", "''") & "%'"
                    Else
                        BuildResolutionString = BuildResolutionString & " or KBResolution Like '%" & Replace(Left(StringResolution, (InStr(StringResolution, " ") - 1)), "'", "''") & "%'"
                    End If
                    StringResolution = Mid(StringResolution, (InStr(StringResolution, " ") + 1))
                    'variable x is used as a counter so that the loop automatically does not get locked in a loop
                    'x will increment even if the user does not change any fields
                    x = x + 1
                Loop
                If Len(SearchString) = 0 Or SearchString = "Not " Then
                    SearchString = SearchString & " ( " & BuildResolutionString & " ) "
                Else
                    SearchString = SearchString & " " & LogicalSearchString & " ( " & BuildResolutionString & " ) "
                End If
            End If
        End If
        If SearchType.SelectedIndex = 0 Then
            If Details.Text <> "" Then
                If Len(SearchString) > 1 And SearchString <> "Not " Then
                    SearchString = SearchString & " " & LogicalSearchString & " KBDescription Like '%" & Replace(Details.Text, "'", "''") & "%'"
                Else
                    SearchString = SearchString & " KBDescription Like '%" & Replace(Details.Text, "'", "''") & "%'"
                End If
            End If
        Else
            If Details.Text <> "" Then
                'takes special characters out of the keyword search
                SearchStringKeyWord = Replace(Details.Text, "       ", " ")
                SearchStringKeyWord = Replace(SearchStringKeyWord, "      ", " ")
                SearchStringKeyWord = Replace(SearchStringKeyWord, "     ", " ")
                SearchStringKeyWord = Replace(SearchStringKeyWord, "    ", " ")
                SearchStringKeyWord = Replace(SearchStringKeyWord, "   ", " ")
                SearchStringKeyWord = Replace(SearchStringKeyWord, "  ", " ") & " "

                x = 1 'variable x is used as a counter so that the loop automatically does not get locked in a loop
                Do Until (Len(SearchStringKeyWord) = 0 Or x = 255)
                    If Len(BuildStringKeyWord) = 0 Then
                        BuildStringKeyWord = " KBDescription Like '%" & Replace(Left(SearchStringKeyWord, (InStr(SearchStringKeyWord, " ") - 1)), "'", "''") & "%'"
                    Else
                        BuildStringKeyWord = BuildStringKeyWord & " or KBDescription Like '%" & Replace(Left(SearchStringKeyWord, (InStr(SearchStringKeyWord, " ") - 1)), "'", "''") & "%'"
                    End If
                    SearchStringKeyWord = Mid(SearchStringKeyWord, (InStr(SearchStringKeyWord, " ") + 1))
                    'variable x is used as a counter so that the loop automatically does not get locked in a loop
                    'x will increment even if the user does not change any fields
                    x = x + 1
                Loop
                If Len(SearchString) = 0 Or SearchString = "Not " Then
                    SearchString = SearchString & " ( " & BuildStringKeyWord & " ) "
                Else
                    SearchString = SearchString & " " & LogicalSearchString & " ( " & BuildStringKeyWord & " ) "
                End If
            End If
        End If
        ' for Search Type
        If KeywordSearchList.Text <> "" And Not IsNothing(KeywordSearchList) Then
            If Len(SearchString) > 1 And SearchString <> "Not " Then
                SearchString = SearchString & " AND KnowledgeBase.KBID in ( Select KnowledgeBaseKeywords.KBID from KnowledgeBaseKeywords where "
            Else
                SearchString = SearchString & " KnowledgeBase.KBID in ( Select KnowledgeBaseKeywords.KBID from KnowledgeBaseKeywords where "
            End If
            Dim SecondPass As Boolean
            SecondPass = False

            Dim currentWord As String
            Dim currentWordLengh As Integer
            Dim IndexToSpace As Integer
            Dim currentWordFull As String

            currentWordFull = KeywordSearchList.Text & " "
            currentWordLengh = Len(currentWordFull)

            IndexToSpace = 1
            While currentWordLengh > 0
                IndexToSpace = InStr(1, currentWordFull, " ")
                currentWord = Left(currentWordFull, IndexToSpace - 1)
                currentWord = Trim(currentWord)
                currentWordFull = Mid(currentWordFull, IndexToSpace + 1)
                currentWordLengh = Len(currentWordFull)
                If Not SecondPass Then
                    SearchString = SearchString & " KBKeyWord Like '%" & Replace(currentWord, "'", "''") & "%'"
                Else
                    SearchString = SearchString & " " & LogicalSearchString & " KBKeyWord Like '%" & Replace(currentWord, "'", "''") & "%'"
                End If
                SecondPass = True
            End While

            SearchString = SearchString & " )"
        End If

        If Len(SearchString) < 1 Or SearchString = "Not " Then SearchString = "1=1" 'handles if no search criteria given, 1=1 is always true, so all records get returned

        Session.Remove("KBSearchCriteriaString")
        Session.Add("KBSearchCriteriaString", SearchString)
        Session.Remove("KnowledgebaseSearchDatagridPage")
        Session.Add("KnowledgebaseSearchDatagridPage", 0) 'set page to go back to the first page of new search
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("KnowledgebaseSearchSortColumn")
        Session.Add("KnowledgebaseSearchSortColumn", SortBy.SelectedItem.Text)
        Session.Remove("KnowledgebaseSearchSortOrder")
        Session.Add("KnowledgebaseSearchSortOrder", IIf(SortOrder.SelectedItem.Text = "Ascending", "Asc", "Desc"))
        Session.Remove("KnowledgebaseSearchSortColumnNumber")
        Session.Add("KnowledgebaseSearchSortColumnNumber", SortBy.SelectedIndex)
        BindData()
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub Tier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier1.SelectedIndexChanged
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BizObj As Object
        Dim ConfigurationSettings As ADODB.Recordset
        ConfigurationSettings = New ADODB.Recordset

        Dim TNewDelimited() As Object
        ReDim TNewDelimited(4)
        Dim lstrLastTierSelected As String
        lstrLastTierSelected = Tier1.SelectedItem.Value

        Tier2.Items.Clear()
        Tier2.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.
        Tier3.Items.Clear()
        Tier3.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.
        Tier4.Items.Clear()
        Tier4.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        If lstrLastTierSelected <> " " Then
            BizObj = CreateObject("EasyAccess.biz")
            ConfigurationSettings = BizObj.getVersionList("Incident", lstrLastTierSelected, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            'now add a new dim choice to the dropdown for each row in the recordset.
            If ConfigurationSettings.EOF = False Then
                ConfigurationSettings.MoveFirst()
            End If

            While ConfigurationSettings.EOF = False
                Tier2.Items.Add(ConfigurationSettings("Version").Value)
                ConfigurationSettings.MoveNext()
            End While

            ConfigurationSettings.Close()
            BizObj = Nothing

        End If
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub Tier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BizObj As Object
        Dim TNewDelimited() As Object
        Dim ConfigurationSettings As ADODB.Recordset
        ReDim TNewDelimited(4)
        ConfigurationSettings = New ADODB.Recordset
        If Tier1.SelectedItem.Value <> " " Then
            TNewDelimited(0) = Tier1.SelectedItem.Value
        End If
        If Tier2.SelectedItem.Value <> " " Then
            TNewDelimited(1) = Tier2.SelectedItem.Value
        End If
        TNewDelimited(2) = " "
        TNewDelimited(3) = " "

        BizObj = CreateObject("EasyAccess.biz")
        ConfigurationSettings = BizObj.getPlatformList("Incident", TNewDelimited, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ConfigurationSettings.EOF Then
            Tier3.Items.Clear()
            Tier3.Items.Add(" ")
            Tier4.Items.Clear()
            Tier4.Items.Add(" ")
            ConfigurationSettings.Close()
            BizObj = Nothing
            Exit Sub
        End If

        'Start clearing out the children list since the user selected a new level from the higher order list.
        Tier3.Items.Clear()
        Tier3.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.
        Tier4.Items.Clear()
        Tier4.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        'now add a new dim choice to the dropdown for each row in the recordset.
        If ConfigurationSettings.EOF = False Then
            ConfigurationSettings.MoveFirst()
        End If

        While ConfigurationSettings.EOF = False
            Tier3.Items.Add(ConfigurationSettings("Platform").Value)
            ConfigurationSettings.MoveNext()
        End While

        ConfigurationSettings.Close()
        BizObj = Nothing
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub Tier3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier3.SelectedIndexChanged
        If Session.Item("Tracing") = "False" Then On Error GoTo UnexpectedError

        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim BizObj As Object
        Dim TNewDelimited() As Object
        Dim ConfigurationSettings As ADODB.Recordset
        ReDim TNewDelimited(4)
        ConfigurationSettings = New ADODB.Recordset
        TNewDelimited(0) = Replace(Tier1.SelectedItem.Value, "'", "''")
        TNewDelimited(1) = Replace(Tier2.SelectedItem.Value, "'", "''")
        TNewDelimited(2) = Replace(Tier3.SelectedItem.Value, "'", "''")
        TNewDelimited(3) = ""

        BizObj = CreateObject("EasyAccess.biz")
        ConfigurationSettings = BizObj.getDatabaseList("Incident", TNewDelimited, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If ConfigurationSettings.EOF Then
            Tier4.Items.Clear()
            Tier4.Items.Add(" ")
            ConfigurationSettings.Close()
            BizObj = Nothing
            Exit Sub
        End If

        Tier4.Items.Clear()
        Tier4.Items.Add(" ") 'do this once or multiple records appear.  The Add sub may not be persistent between postbacks.

        'now add a new dim choice to the dropdown for each row in the recordset.
        If ConfigurationSettings.EOF = False Then
            ConfigurationSettings.MoveFirst()
        End If

        While ConfigurationSettings.EOF = False
            Tier4.Items.Add(ConfigurationSettings("DB").Value)
            ConfigurationSettings.MoveNext()
        End While

        ConfigurationSettings.Close()
        BizObj = Nothing
        Exit Sub
UnexpectedError:
    End Sub

    Private Sub LogicalOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If LogicalOperator.Items(0).Selected Then
            LogicalOperator.Items(1).Selected = False
        End If
        If LogicalOperator.Items(1).Selected Then
            LogicalOperator.Items(0).Selected = False
        End If
    End Sub

    Public Sub ClearDirtyData()
        On Error Resume Next
        Dim objBiz As New bizClass
        objBiz.ClearKnowledgebaseDirtyData()
        objBiz = Nothing
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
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
End Class
