Option Strict Off
''' <summary>
''' Code-behind for the page that shows, creates, modifies and deletes one knowledgebase entry. The
''' entry being worked on is identified by Session("RecordLockKBID"). Unsaved form values live in
''' session keys prefixed "Knowledgebase", which lets them survive trips to the sub-pages for
''' resolution, keywords, attachments and search. Messages reach the user as client-side VBScript
''' MsgBox calls written into the ErrorMessage literal.
''' </summary>
Public Class Knowledgebase
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Product, Version, Platform and Database are the four categorization tiers. Each lower list
    ''' is rebuilt from the selection above it by the SelectedIndexChanged handlers. Each list
    ''' starts with a single-space item that stands for "nothing chosen".
    ''' </summary>
    Protected WithEvents Product As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Version As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Platform As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Database As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Summary As System.Web.UI.WebControls.TextBox
    Protected WithEvents Details As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the id of the loaded entry. Empty means a new entry: SaveKnowledgebase_Click then
    ''' sends "Insert" instead of "Update", and DeleteKnowledgebase_Click refuses to run.
    ''' </summary>
    Protected WithEvents KBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents KBDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents IncidentID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ProductLabel As System.Web.UI.WebControls.Label
    Protected WithEvents VersionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PlatformLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DatabaseLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CategorizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBOwnerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents IncidentIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SummaryLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DetailsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents URLLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents KnowledgebaseInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents YesButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoButton As System.Web.UI.WebControls.Button
    Protected WithEvents NewKnowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents SaveKnowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteKnowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents KBYesButton As System.Web.UI.WebControls.Button
    Protected WithEvents KBNoButton As System.Web.UI.WebControls.Button
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents KBURLTextBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents KBSearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents KeywordsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents KnowledgebaseLabel As System.Web.UI.WebControls.Label
    Protected WithEvents KBOwnerTextbox As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Item 0 of this list doubles as a display slot. A stored owner is written into its text and
    ''' selected, so that owner shows even when it is not in the agent list.
    ''' </summary>
    Protected WithEvents KBOwner As System.Web.UI.WebControls.DropDownList
    Protected WithEvents PrintKnowledgeBase As System.Web.UI.WebControls.Button
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Resolution As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents ShowResolution As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives script blocks, such as a MsgBox call, that run in the browser when the page
    ''' renders. Page_Load empties it at the start of each request, so a message shows only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SelectKBResolution As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents GoURL As System.Web.UI.WebControls.Button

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
    ''' Builds the page on every request: session and permission checks, filling the lookup lists,
    ''' loading the locked entry on first view, applying permissions, and finally restoring unsaved
    ''' values. The order matters, because RestoreDirtyData runs last and so overrides the values
    ''' read from the database.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Session("Tracing") set to "False", any runtime error jumps to e_0, which closes the
        ' recordset and ends the handler quietly. With any other value, errors propagate to
        ' ASP.NET so they can be seen.
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        Dim bizObject As Object
        ' One recordset variable is reused for every lookup below. Each lookup closes it before
        ' the next call replaces it.
        Dim UserNTID As ADODB.Recordset
        Dim Recordset As ADODB.Recordset
        Dim CurrentField As ADODB.Field

        Dim KBIDKey As VariantType
        ErrorMessage.Text = ""

        ' A stored LCID of 0 is skipped, which leaves the session culture at its default.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Response.Redirect with one argument ends the response, so nothing below runs for a
        ' timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Single quotes in the login id are doubled before the check, the same escaping used for
        ' every value sent to the business object. Users without Read on the Incident module get
        ' only the message and an otherwise unbuilt page.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Knowledgebase.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' When the user came here from an incident, a link back to it is shown. Contacts see a
        ' fixed English caption. Others see the translated "Back to Incident" followed by the
        ' incident id.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            GoBack.Visible = True
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                GoBack.Text = "Back to Request " & Session("RecordLockIncidentID")
            Else
                GoBack.Text = Application(Session("Language") & " Back to Incident") & " " & Session("RecordLockIncidentID")
            End If
        End If


        UserNTID = New ADODB.Recordset
        Recordset = New ADODB.Recordset


        ' Lists are filled only while they are empty. On later postbacks the items already held by
        ' the control are reused and the lookup is not repeated. The leading " " item is the blank
        ' choice that other handlers test for.
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            UserNTID = CreateObject("EasyAccess.biz").getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is guarded because ADO raises an error on MoveFirst over an empty
            ' recordset. The While loop then simply adds nothing.
            If UserNTID.EOF = False Then UserNTID.MoveFirst()
            While UserNTID.EOF = False
                Product.Items.Add(UserNTID.Fields("Product").Value)
                UserNTID.MoveNext()
            End While
            UserNTID.Close()

            bizObject = Nothing


        End If

        ' The lower tiers get only their blank item here. Their real choices arrive from the
        ' cascade handlers once a higher tier is picked.
        If Version.Items.Count < 1 Then Version.Items.Add(" ")
        If Platform.Items.Count < 1 Then Platform.Items.Add(" ")
        If Database.Items.Count < 1 Then Database.Items.Add(" ")

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")

            UserNTID = CreateObject("EasyAccess.biz").getKBStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If UserNTID.EOF = False Then UserNTID.MoveFirst()
            While UserNTID.EOF = False
                Status.Items.Add(UserNTID.Fields("KBStatus").Value)
                UserNTID.MoveNext()
            End While
            UserNTID.Close()

            bizObject = Nothing


        End If

        ' The owner list comes from getAgentList, and each AgentID becomes one item after the
        ' blank entry.
        If KBOwner.Items.Count < 1 Then
            KBOwner.Items.Clear()
            KBOwner.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            UserNTID = bizObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If UserNTID.EOF = False Then
                UserNTID.MoveFirst()
            End If
            While UserNTID.EOF = False
                KBOwner.Items.Add(UserNTID.Fields("AgentID").Value)
                UserNTID.MoveNext()
            End While
            UserNTID.Close()
            bizObject = Nothing

        End If

        If Not Page.IsPostBack Then
            LoadTooltips()
        End If

        ' Captions are translated only on the first request for non-English sessions. On later
        ' postbacks the translated text carries over in the controls.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            IncidentConsole.Text = "Request Console"
        End If

        ' An id stored under the key RecordLockKnowledgebaseID is copied to RecordLockKBID, so the
        ' rest of the page reads a single key.
        If IsNothing(Session("RecordLockKBID")) AndAlso Not IsNothing(Session("RecordLockKnowledgebaseID")) Then
            Session.Add("RecordLockKBID", Session("RecordLockKnowledgebaseID"))
        End If

        If Not IsNothing(Session("RecordLockKBID")) Then

            KBIDKey = Session("RecordLockKBID")
            ' The entry is read only on first view and only for a numeric id. Postbacks keep the
            ' user's edits instead of reloading from the database.
            If IsNumeric(KBIDKey) = True And Page.IsPostBack = False Then

                KBID.Text = KBIDKey
                KnowledgebaseLabel.Text = Application(Session("Language") & " Knowledgebase") & " " & KBIDKey
                bizObject = CreateObject("EasyAccess.biz")
                UserNTID = bizObject.getKBEntry(KBIDKey, Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Every field is guarded with IsDBNull. A NULL column leaves its control as it
                ' was, normally empty or the blank list item.
                If IsDBNull(UserNTID.Fields("KBSummary").Value) = False Then
                    Summary.Text = UserNTID.Fields("KBSummary").Value
                End If
                If IsDBNull(UserNTID.Fields("KBResolution").Value) = False Then
                    Resolution.Text = UserNTID.Fields("KBResolution").Value
                End If

                If IsDBNull(UserNTID.Fields("KBDescription").Value) = False Then
                    Details.Text = UserNTID.Fields("KBDescription").Value
                End If

                If IsDBNull(UserNTID.Fields("KBURL").Value) = False Then
                    If UserNTID.Fields("KBURL").Value <> "" Then
                        KBURLTextBox.Text = UserNTID.Fields("KBURL").Value
                    Else
                        KBURLTextBox.Text = "http://"
                    End If
                End If
                If IsDBNull(UserNTID.Fields("KBOwner").Value) = False Then
                    ' The stored owner replaces the text of the blank item 0 and that item is
                    ' selected. The value therefore displays even if the agent no longer appears
                    ' in getAgentList.
                    KBOwner.Items.Item(0).Text() = UserNTID.Fields("KBOwner").Value
                    KBOwner.SelectedIndex = 0
                End If


                If IsDBNull(UserNTID.Fields("KBDate").Value) = False Then
                    KBDate.Text = UserNTID.Fields("KBDate").Value
                End If

                If IsDBNull(UserNTID.Fields("KBIncidentID").Value) = False Then
                    ' 0 is the stored value for "no incident", which SaveKnowledgebase_Click
                    ' writes when the box is empty. It is shown as an empty box rather than "0".
                    If UserNTID.Fields("KBIncidentID").Value <> 0 Then
                        IncidentID.Text = UserNTID.Fields("KBIncidentID").Value
                    End If
                End If

                If IsDBNull(UserNTID.Fields("KBProduct").Value) = False Then
                    ' As with the owner, each tier's stored value overwrites the text of the blank
                    ' first item. Because a DropDownList with no explicit selection renders its
                    ' first item, that value is what appears.
                    Product.Items.Item(0).Text() = UserNTID.Fields("KBProduct").Value
                End If
                If IsDBNull(UserNTID.Fields("KBVersion").Value) = False Then
                    Version.Items.Item(0).Text() = UserNTID.Fields("KBVersion").Value
                End If
                If IsDBNull(UserNTID.Fields("KBPlatform").Value) = False Then
                    Platform.Items.Item(0).Text() = UserNTID.Fields("KBPlatform").Value
                End If
                If IsDBNull(UserNTID.Fields("KBDB").Value) = False Then
                    Database.Items.Item(0).Text() = UserNTID.Fields("KBDB").Value
                End If

                If IsDBNull(UserNTID.Fields("KBStatus").Value) = False Then
                    Status.Items.Item(0).Text() = UserNTID.Fields("KBStatus").Value
                End If

                UserNTID.Close()

                bizObject = Nothing

                ' A loaded entry switches the save button caption to the translated "Modify" and
                ' enables Delete and Print. SetLoginView, called next, can still disable them by
                ' permission.
                SaveKnowledgebase.Text = Application(Session("Language") & " Modify")
                DeleteKnowledgebase.Enabled = True
                PrintKnowledgeBase.Enabled = True


            End If

        End If

        SetLoginView()

        ' Resolution, attachments, associations and keywords all work on a saved entry, so their
        ' buttons stay disabled until a KB id is held in the session.
        If IsNothing(Session("RecordLockKBID")) Then
            ResolutionButton.Enabled = False
            Attachments.Enabled = False
            Associations.Enabled = False
            KeywordsButton.Enabled = False
        Else
            ResolutionButton.Enabled = True
            Attachments.Enabled = True
            Associations.Enabled = True
            KeywordsButton.Enabled = True
        End If

        ' Runs after the database load, so values saved by SaveDirtyData before visiting a
        ' sub-page win over the stored ones.
        If Not Page.IsPostBack Then
            If Not Page.IsPostBack Then
                RestoreDirtyData()
            End If
        End If

        ' Agents see the translated caption for this button. Contacts keep the caption set by
        ' Translate or the markup.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            SelectKBResolution.Text = Application(Session("Language") & " This solves my request")
        End If

' Reached both by normal fall-through and by an error. The state test avoids closing a recordset
' that was never opened or is already closed.
e_0:
        If Not UserNTID Is Nothing AndAlso UserNTID.State = ADODB.ObjectStateEnum.adStateOpen Then UserNTID.Close()
    End Sub

    ''' <summary>
    ''' Sends the user to the knowledgebase search page without keeping any form values.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnowledgebaseSearch.aspx")

    End Sub 'SearchButton_Click

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the Version list for the chosen product and resets Platform and Database to their
    ''' blank item, because their choices depend on the tiers above. Example: changing Product
    ''' clears any Platform chosen for the previous product.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Recordset As ADODB.Recordset
        Recordset = New ADODB.Recordset
        Dim ProductToUse As String = Replace(Product.SelectedItem.Value, "'", "''")
        Dim bizObject As Object
        Version.Items.Clear()
        Version.Items.Add(" ")
        ' The blank item survives the quote doubling unchanged as " ". With no product chosen,
        ' Version therefore keeps only its blank item and no lookup is made.
        If ProductToUse <> " " Then
            bizObject = CreateObject("EasyAccess.biz")
            Recordset = bizObject.getVersionList("Incident", ProductToUse, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then Recordset.MoveFirst()
            While Not Recordset.EOF
                Version.Items.Add(Recordset.Fields("Version").Value)
                Recordset.MoveNext()
            End While
            Recordset.Close()
            bizObject = Nothing
        End If
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        ' Moves the browser's focus to the next tier so the user can keep choosing in order.
        SetFocus(Version)
e_0:
    End Sub
    ''' <summary>
    ''' Fills Platform from the chosen product and version. An empty result leaves only the blank
    ''' item and exits before setting focus.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As Object

        ' Dim (4) gives five slots, 0 to 4. Slots 0 and 1 stay Nothing when their tier is blank,
        ' while slots 2 and 3 are set to " " to mark the lower tiers as unchosen.
        Dim CriteriaVar(4) As Object
        Dim Recordset As ADODB.Recordset
        Recordset = New ADODB.Recordset

        If Product.SelectedItem.Value <> " " Then
            CriteriaVar(0) = Replace(Product.SelectedItem.Value, "'", "''")
        End If

        If Version.SelectedItem.Value <> " " Then
            CriteriaVar(1) = Replace(Version.SelectedItem.Value, "'", "''")
        End If

        CriteriaVar(2) = " "
        CriteriaVar(3) = " "

        bizObject = CreateObject("EasyAccess.biz")
        Recordset = bizObject.getPlatformList("Incident", CriteriaVar, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An empty recordset is closed and the list reset here, so the loop below runs only when
        ' rows exist.
        If Recordset.EOF = True Then
            Recordset.Close()
            bizObject = Nothing
            Platform.Items.Clear()
            Platform.Items.Add(" ")

            Exit Sub
        End If
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        If Recordset.EOF = False Then Recordset.MoveFirst()
        While Recordset.EOF = False
            Platform.Items.Add(Recordset.Fields("Platform").Value)
            Recordset.MoveNext()
        End While
        Recordset.Close()
        bizObject = Nothing
        SetFocus(Platform)
e_0:
    End Sub
    ''' <summary>
    ''' Fills Database from the first three tiers. Unlike the Version handler, the tier values are
    ''' passed as they are, including a " " placeholder. Slot 3 is sent as an empty string.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As Object


        Dim CriteriaVar(4) As Object
        Dim Recordset As ADODB.Recordset
        Recordset = New ADODB.Recordset

        CriteriaVar(0) = Replace(Product.SelectedItem.Value, "'", "''")
        CriteriaVar(1) = Replace(Version.SelectedItem.Value, "'", "''")
        CriteriaVar(2) = Replace(Platform.SelectedItem.Value, "'", "''")
        CriteriaVar(3) = ""
        bizObject = CreateObject("EasyAccess.biz")
        Recordset = bizObject.getDatabaseList("Incident", CriteriaVar, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset.EOF = True Then
            Recordset.Close()
            bizObject = Nothing
            Database.Items.Clear()
            Database.Items.Add(" ")

            Exit Sub
        End If
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Recordset.EOF = False Then Recordset.MoveFirst()
        While Recordset.EOF = False
            Database.Items.Add(Recordset.Fields("DB").Value)
            Recordset.MoveNext()
        End While
        Recordset.Close()
        bizObject = Nothing
        SetFocus(Database)

e_0:
    End Sub
    ''' <summary>
    ''' Saves the form through saveKBEntry after validating in this order: Create permission, a
    ''' non-empty summary, a parsable date if one is given, and a numeric incident id if one is
    ''' given. The first failure shows a message, focuses the field and stops.
    ''' </summary>
    Private Sub SaveKnowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveKnowledgebase.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        Dim KBID_Input As Object
        Dim bizObject As Object

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Knowledgebase Entry.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Summary.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter a Summary.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        If Trim(KBDate.Text) <> "" Then
            If Not IsDate(KBDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The KB Date is not a correct Date / Time format. Please use the Calendar to select.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(KBDate)
                Exit Sub
            End If
        End If
        ' Only non-blank text is checked. An empty box is allowed and later stored as 0.
        If IsNumeric(IncidentID.Text) = False And Trim(IncidentID.Text) <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The KB IncidentID must be Numeric.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(IncidentID)
            Exit Sub
        End If

        ' Fifteen slots, 0 to 14. Slots 0 to 13 carry, in order: id, status, date, incident id,
        ' owner, summary, resolution, details, the four tiers, URL and the Insert/Update mode.
        Dim CriteriaVar(14) As Object

        CriteriaVar(0) = Replace(KBID.Text, "'", "''")
        CriteriaVar(1) = Replace(Status.SelectedItem.Value, "'", "''")

        ' A blank date defaults to today, built as year-month-day with no zero padding, so month 3
        ' day 7 gives "-3-7" after the year.
        If Trim(KBDate.Text) = "" Then
            Dim dtNow As Date = Now
            CriteriaVar(2) = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow)
        Else
            CriteriaVar(2) = Replace(KBDate.Text, "'", "''")
        End If
        If IncidentID.Text = "" Then
            CriteriaVar(3) = 0
        Else
            CriteriaVar(3) = Replace(IncidentID.Text, "'", "''")
        End If

        ' The owner is taken from the item text, because item 0's text may hold a stored owner
        ' that is not a real list value.
        CriteriaVar(4) = Replace(KBOwner.SelectedItem.Text, "'", "''")
        CriteriaVar(5) = Replace(Summary.Text, "'", "''")
        CriteriaVar(6) = Replace(Resolution.Text, "'", "''")
        CriteriaVar(7) = Replace(Details.Text, "'", "''")
        CriteriaVar(8) = Replace(Product.SelectedItem.Value, "'", "''")
        CriteriaVar(9) = Replace(Version.SelectedItem.Value, "'", "''")
        CriteriaVar(10) = Replace(Platform.SelectedItem.Value, "'", "''")
        CriteriaVar(11) = Replace(Database.SelectedItem.Value, "'", "''")
        CriteriaVar(12) = Replace(KBURLTextBox.Text, "'", "''")
        ' An empty KBID means the form was never saved, so the business object is asked to insert.
        ' Otherwise it updates the existing row.
        If KBID.Text = "" Then
            CriteriaVar(13) = "Insert"
        Else
            CriteriaVar(13) = "Update"
        End If

        bizObject = CreateObject("EasyAccess.biz")
        ' saveKBEntry returns the entry's id. For an insert this is the new id, which then becomes
        ' the page's KBID, caption and session lock.
        KBID_Input = bizObject.saveKBEntry(CriteriaVar, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing
        KBID.Text = KBID_Input

        KnowledgebaseLabel.Text = Application(Session("Language") & " Knowledgebase") & " " & KBID_Input

        ' Remove then Add replaces the session value, so the sub-page buttons and later loads
        ' target the saved entry.
        Session.Remove("RecordLockKBID")
        Session.Add("RecordLockKBID", KBID_Input)

        SaveKnowledgebase.Text = Application(Session("Language") & " Modify")
        ResolutionButton.Enabled = True
        Attachments.Enabled = True
        Associations.Enabled = True
        KeywordsButton.Enabled = True
        DeleteKnowledgebase.Enabled = True
        PrintKnowledgeBase.Enabled = True
        DeleteKnowledgebase.Enabled = True
        DeleteKnowledgebase.Text = Application(Session("Language") & " Delete")
        ' Any half-finished delete confirmation is cancelled by disabling Yes and No after a save.
        KBYesButton.Enabled = False
        KBNoButton.Enabled = False
        ' Exit Sub keeps a successful save from falling into the error message below.
        Exit Sub

e_0:
        ' Response.Redirect raises ThreadAbortException, for example on the session-timeout
        ' redirect. That case is excluded so a normal redirect is not reported as a failed save.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Knowledgebase entry could not be saved.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Sets hover help text for the English UI only. Other languages get no tooltips from here.
    ''' </summary>
    Private Sub LoadTooltips()
        If Session("Language") = "English" Then
            Product.ToolTip = "Please select the Tier 1"
            Version.ToolTip = "Please select the Tier 2"
            Platform.ToolTip = "Please select the Tier 3"
            Database.ToolTip = "Please select the Tier 4"
            Summary.ToolTip = "Please enter a Summary of the Knowledgebase"
            Resolution.ToolTip = "Please enter the Resolution of the Knowledgebase"
            Details.ToolTip = "Please enter the Details of the Knowledgebase"
            KBID.ToolTip = "The unique Database Identifier for this Knowledgebase"
            Status.ToolTip = "Please select the Status of the Knowledgebase"
            KBOwner.ToolTip = "Please enter the Knowledgebase Owner"
            KBDate.ToolTip = "Please enter the Knowledgebase Date"
            IncidentID.ToolTip = "Please enter the IncidentID that inspired this Knowledgebase"
            ProductLabel.ToolTip = "Please select the Product"
            VersionLabel.ToolTip = "Please select the Version"
            PlatformLabel.ToolTip = "Please select the Platform"
            DatabaseLabel.ToolTip = "Please select the Database"
            CategorizationLabel.ToolTip = "Please Categorize this Knowledgebase"
            KBIDLabel.ToolTip = "Unique database identifier for this Knowledgebase"
            StatusLabel.ToolTip = "Please select a Status of the Knowledgebase"
            KBOwnerLabel.ToolTip = "Please select an Owner of this Knowledgebase"
            KBDateLabel.ToolTip = "Please select the Date of the Knowledgebase"
            IncidentIDLabel.ToolTip = "Please enter the IncidentID that inspired this Knowledgebase"
            SummaryLabel.ToolTip = "Please enter the Summary of the Knowledgebase"
            DetailsLabel.ToolTip = "Please enter the Details of the Knowledgebase"
            URLLabel.ToolTip = "Link to a web site with related information for this Knowledgebase"
            KnowledgebaseInformationLabel.ToolTip = "Knowledgebase Information"
            KBYesButton.ToolTip = "Click here to delete the Knowledgebase"
            KBNoButton.ToolTip = "Click here to NOT delete the Knowledgebase"
            NewKnowledgebase.ToolTip = "Click here to start a new Knowledgebase"
            SaveKnowledgebase.ToolTip = "Click here to Save the current Knowledgebase"
            DeleteKnowledgebase.ToolTip = "Click here to Delete the current Knowledgebase"
            KBURLTextBox.ToolTip = "URL linking to relavent information for this Knowledgebase."
        End If

    End Sub
    ''' <summary>
    ''' Captions come from Application values keyed by the session language, a space and the English
    ''' phrase. For example, language "French" reads the key "French Tier 1" for the first tier
    ''' label.
    ''' </summary>
    Private Sub Translate()
        ProductLabel.Text = Application(Session("Language") & " Tier 1")
        VersionLabel.Text = Application(Session("Language") & " Tier 2")
        PlatformLabel.Text = Application(Session("Language") & " Tier 3")
        DatabaseLabel.Text = Application(Session("Language") & " Tier 4")

        SummaryLabel.Text = Application(Session("Language") & " Summary")
        ResolutionButton.Text = Application(Session("Language") & " Resolution")
        DetailsLabel.Text = Application(Session("Language") & " Details")

        KBIDLabel.Text = Application(Session("Language") & " KBID")

        StatusLabel.Text = Application(Session("Language") & " Status")

        KBOwnerLabel.Text = Application(Session("Language") & " KB Owner")

        KBDateLabel.Text = Application(Session("Language") & " KB Date")

        IncidentIDLabel.Text = Application(Session("Language") & " IncidentID")

        CategorizationLabel.Text = Application(Session("Language") & " Categorization")

        KBIDLabel.Text = Application(Session("Language") & " KBID")

        StatusLabel.Text = Application(Session("Language") & " Status")

        GoURL.Text = Application(Session("Language") & " Go")

        KBDateLabel.Text = Application(Session("Language") & " KB Date")

        URLLabel.Text = Application(Session("Language") & " URL")

        KnowledgebaseInformationLabel.Text = Application(Session("Language") & " Knowledgebase Information")

        KBYesButton.Text = Application(Session("Language") & " Yes")

        KBNoButton.Text = Application(Session("Language") & " No")

        NewKnowledgebase.Text = Application(Session("Language") & " Clear")

        SaveKnowledgebase.Text = Application(Session("Language") & " Save")

        DeleteKnowledgebase.Text = Application(Session("Language") & " Delete")

        URLLabel.Text = Application(Session("Language") & " URL")

        PrintKnowledgeBase.Text = Application(Session("Language") & " Print Knowledgebase")

        KBSearchButton.Text = Application(Session("Language") & " Search")
        KeywordsButton.Text = Application(Session("Language") & " Keywords")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")



        Incident.Text = Application(Session("Language") & " Knowledgebase")


        Label2.Text = Application(Session("Language") & " Resolution")
        ShowResolution.Text = Application(Session("Language") & " Expand")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")

        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change my Profile")
        ChangePassword.Text = Application(Session("Language") & " Change my Password")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")

        GoBack.Text = Application(Session("Language") & " Go Back")
        SelectKBResolution.Text = Application(Session("Language") & " This solves my request")
    End Sub


    ''' <summary>
    ''' Clears the form for a new entry. Selected items keep their position, but their text is
    ''' overwritten; for example, Status's selected item is renamed "Current". The session copies
    ''' and the KB lock are then dropped before redirecting.
    ''' </summary>
    Private Sub NewKnowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewKnowledgebase.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        KBID.Text = ""
        Status.SelectedItem.Text = "Current"
        KBDate.Text = ""
        IncidentID.Text = ""
        KBOwner.Items.Item(0).Text() = ""
        KBOwner.SelectedIndex = 0
        Summary.Text = ""
        Resolution.Text = ""
        Details.Text = ""

        Product.SelectedItem.Text = ""
        Version.SelectedItem.Text = ""
        Platform.SelectedItem.Text = ""
        Database.SelectedItem.Text = ""

        DeleteKnowledgebase.Enabled = False
        PrintKnowledgeBase.Enabled = True
        ' Clearing the saved session values stops RestoreDirtyData from putting the old entry back
        ' on the reloaded page.
        ClearDirtyData()
        DeleteKnowledgebase.Enabled = False
        PrintKnowledgeBase.Enabled = True
        SaveKnowledgebase.Text = Application(Session("Language") & " Save")
        ' Without the lock, the redirected request skips the database load and disables the
        ' sub-page buttons.
        Session.Remove("RecordLockKBID")

        SaveKnowledgebase.Text = Application(Session("Language") & " Save")


        Dim UserNTID As ADODB.Recordset
        Dim bizObject As Object

        UserNTID = New ADODB.Recordset
        KBOwner.Items.Clear()
        KBOwner.Items.Add(" ")
        bizObject = CreateObject("EasyAccess.biz")
        UserNTID = bizObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If UserNTID.EOF = False Then
            UserNTID.MoveFirst()
            While UserNTID.EOF = False
                KBOwner.Items.Add(UserNTID.Fields("AgentID").Value)
                UserNTID.MoveNext()
            End While
        End If
        UserNTID.Close()
        bizObject = Nothing


        ' A fresh GET of this page discards the edited control state and rebuilds the lists from
        ' the lookups.
        Response.Redirect("Knowledgebase.aspx")

e_0:
    End Sub

    ''' <summary>
    ''' Builds a SQL WHERE fragment from the filled fields and stores it in
    ''' Session("KBSearchCriteriaString") for the search page. Tier values "-- All --" and " " mean
    ''' no filter. Numeric fields are included only when IsNumeric passes. Text fields match with
    ''' LIKE '%...%'.
    ''' </summary>
    Private Sub SearchKB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim WhereClause As String = ""
        Dim AndWord As String = " AND"

        If Product.SelectedItem.Value <> "-- All --" And Product.SelectedItem.Value <> " " Then WhereClause = " KBProduct = '" & Product.SelectedItem.Value & "'"


        If Version.SelectedItem.Value <> "-- All --" And Version.SelectedItem.Value <> " " Then
            ' A length above 1 means an earlier condition exists, so " AND" is put in between.
            ' Example: Product X then Status Current gives " KBProduct = 'X'  AND KBStatus
            ' ='Current'".
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBVersion ='" & Version.SelectedItem.Value & "'"
            Else
                WhereClause = " KBVersion ='" & Version.SelectedItem.Value & "'"
            End If
        End If
        If Platform.SelectedItem.Value <> "-- All --" And Platform.SelectedItem.Value <> " " Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBPlatform ='" & Platform.SelectedItem.Value & "'"
            Else
                WhereClause = " KBPlatform ='" & Platform.SelectedItem.Value & "'"
            End If
        End If

        If Database.SelectedItem.Value <> "-- All --" And Database.SelectedItem.Value <> " " Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBDB ='" & Database.SelectedItem.Value & "'"
            Else
                WhereClause = " KBDB ='" & Database.SelectedItem.Value & "'"
            End If
        End If

        If KBID.Text <> "" And IsNumeric(KBID.Text) Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause & " " & AndWord & " KBID = " & KBID.Text
            Else
                WhereClause = " KBID = " & KBID.Text
            End If
        End If

        If Status.SelectedItem.Value <> " " Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBStatus ='" & Status.SelectedItem.Value & "'"
            Else
                WhereClause = " KBStatus ='" & Status.SelectedItem.Value & "'"
            End If
        End If


        ' The owner filter compares against the item text, matching how the owner is displayed and
        ' saved.
        If KBOwner.SelectedItem.Text <> "" Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBOwner ='" & Replace(KBOwner.SelectedItem.Text, "'", "''") & "'"
            Else
                WhereClause = " KBOwner ='" & Replace(KBOwner.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If IncidentID.Text <> "" And IsNumeric(IncidentID.Text) Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause & " " & AndWord & " KBIncidentID = " & IncidentID.Text
            Else
                WhereClause = " KBIncidentID =" & IncidentID.Text
            End If
        End If

        If Summary.Text <> "" Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBSummary Like '%" & Replace(Summary.Text, "'", "''") & "%'"
            Else
                WhereClause = " KBSummary Like '%" & Replace(Summary.Text, "'", "''") & "%'"
            End If
        End If

        If Trim(Resolution.Text) <> "" Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBResolution Like '%" & Replace(Resolution.Text, "'", "''") & "%'"
            Else
                WhereClause = " KBResolution Like '%" & Replace(Resolution.Text, "'", "''") & "%'"
            End If
        End If

        If Details.Text <> "" Then
            If Len(WhereClause) > 1 Then
                WhereClause = WhereClause + " " + AndWord + " KBDescription Like '%" & Replace(Details.Text, "'", "''") & "%'"
            Else
                WhereClause = " KBDescription Like '%" & Replace(Details.Text, "'", "''") & "%'"
            End If
        End If

        ' With no criteria at all, "1=1" matches every row.
        If Len(WhereClause) < 1 Then WhereClause = "1=1"
        Session.Remove("KBSearchCriteriaString")
        Session.Add("KBSearchCriteriaString", WhereClause)

e_0:
    End Sub
    ''' <summary>
    ''' First stage of a two-step delete. The first click changes the caption to the translated "Are
    ''' you sure?", disables this button and enables Yes and No. The real delete happens in
    ''' KBYesButton_Click.
    ''' </summary>
    Private Sub DeleteKnowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteKnowledgebase.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to delete a Knowledgebase Entry.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If KBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a Knowledgebase to delete. ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The stage is read from the button caption. The caption comparison must use the same
        ' translated "Delete" text that every other handler writes back.
        If DeleteKnowledgebase.Text = Application(Session("Language") & " Delete") Then
            DeleteKnowledgebase.Text = Application(Session("Language") & " Are you sure?")
            DeleteKnowledgebase.Enabled = False
            KBNoButton.Enabled = True
            KBYesButton.Enabled = True
            Exit Sub
        Else
            DeleteKnowledgebase.Text = Application(Session("Language") & " Delete")
            DeleteKnowledgebase.Enabled = True
            KBNoButton.Enabled = False
            KBYesButton.Enabled = False

        End If

e_0:
    End Sub

    ''' <summary>
    ''' Deletes the entry and its traces in order: the KB row, attachment rows for the KnowledgeBase
    ''' module, KBID references in KnownError, Problem and Incident, an optional audit row, and
    ''' finally the attachment folder on disk. Then the form is cleared and the page reloads.
    ''' </summary>
    Private Sub KBYesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KBYesButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The id is inserted unquoted into the SQL strings below, so only a numeric KBID lets the
        ' delete go ahead.
        If Not IsNumeric(KBID.Text) Then
            Exit Sub
        End If

        Dim KBID_Input As String
        Dim AttachmentDir As String
        KBID_Input = KBID.Text

        Dim bizObject As Object
        KBID_Input = CreateObject("EasyAccess.biz").deleteKBEntry(KBID_Input, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        bizObject = CreateObject("EasyAccess.biz").EADelete("Attachments", "EAModule = 'KnowledgeBase' And EAModuleID = " & KBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing

        bizObject = CreateObject("EasyAccess.biz").EASQL("Update KnownError Set KBID = NULL  Where KBID = " & KBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        bizObject = CreateObject("EasyAccess.biz").EASQL("Update Problem Set KBID = NULL  Where KBID = " & KBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        bizObject = CreateObject("EasyAccess.biz").EASQL("Update Incident Set KBID = NULL  Where KBID = " & KBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        If Session("Auditing") = "Enabled" Then
            ' Each used slot holds a "column = value" pair for EASave. Only slots 0 to 5 are
            ' filled out of the 256.
            Dim CriteriaVar(255) As Object
            CriteriaVar(0) = "ID = " & KBID.Text
            CriteriaVar(1) = "AuditField = 'Delete Knowledgebase'"
            CriteriaVar(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            CriteriaVar(3) = "Action = 'Delete'"
            CriteriaVar(4) = "EAModule = 'Knowledgebase'"
            Dim dtNow As Date = Now()
            ' The timestamp is built from its parts without zero padding. The hour, minute and
            ' second can therefore be one digit each.
            CriteriaVar(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            bizObject = CreateObject("EasyAccess.biz")
            bizObject.EASave("Audit", "AuditID", CriteriaVar, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        ' The folder is the attachment root plus "K" and the id. "D:\Att" and "D:\Att\" both give
        ' "D:\Att\K12" for id 12.
        AttachmentDir = Trim(Session("AttachmentUNC"))

        ' File errors, such as a missing folder or no files, are ignored so they cannot block the
        ' rest of the delete. The previous handler is restored right after.
        On Error Resume Next
        If Right(AttachmentDir, 1) = "\" Then
            AttachmentDir = AttachmentDir & "K" & KBID.Text
        Else
            AttachmentDir = AttachmentDir & "\K" & KBID.Text
        End If
        Kill(AttachmentDir & "\*.*")
        RmDir(AttachmentDir)

        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        Else
            On Error GoTo 0
        End If

        KBID.Text = ""
        Status.SelectedItem.Text = "Current"
        KBDate.Text = ""
        IncidentID.Text = ""
        KBOwner.Items.Item(0).Text() = ""
        KBOwner.SelectedIndex = 0
        Summary.Text = ""
        Resolution.Text = ""
        Details.Text = ""
        Product.SelectedItem.Text = ""
        Version.SelectedItem.Text = ""
        Platform.SelectedItem.Text = ""
        Database.SelectedItem.Text = ""
        DeleteKnowledgebase.Enabled = False
        SaveKnowledgebase.Text = Application(Session("Language") & " Save")
        DeleteKnowledgebase.Text = Application(Session("Language") & " Delete")
        PrintKnowledgeBase.Enabled = False

        KBNoButton.Enabled = False
        KBYesButton.Enabled = False

        ResolutionButton.Enabled = False
        Attachments.Enabled = False
        KeywordsButton.Enabled = False
        ' Dropping the lock and the session copies makes the redirected load show an empty form
        ' with the sub-page buttons disabled.
        Session.Remove("RecordLockKBID")
        ClearDirtyData()

        Dim UserNTID As ADODB.Recordset


        UserNTID = New ADODB.Recordset
        KBOwner.Items.Clear()
        KBOwner.Items.Add(" ")
        bizObject = CreateObject("EasyAccess.biz")
        UserNTID = bizObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If UserNTID.EOF = False Then
            UserNTID.MoveFirst()
            While UserNTID.EOF = False
                KBOwner.Items.Add(UserNTID.Fields("AgentID").Value)
                UserNTID.MoveNext()
            End While
        End If
        UserNTID.Close()
        bizObject = Nothing

        ' The search results page is reset to its first page, since the deleted entry may have
        ' been on the page being shown.
        Session.Remove("KnowledgebaseSearchDatagridPage")
        Session.Add("KnowledgebaseSearchDatagridPage", 0)

        Response.Redirect("Knowledgebase.aspx")

e_0:
    End Sub

    ''' <summary>
    ''' Cancels the delete confirmation, restoring the Delete caption and disabling Yes and No.
    ''' </summary>
    Private Sub KBNoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KBNoButton.Click
        DeleteKnowledgebase.Enabled = True
        DeleteKnowledgebase.Text = Application(Session("Language") & " Delete")
        KBYesButton.Enabled = False
        KBNoButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Performs only the session-timeout redirect.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
e_0:
    End Sub
    ''' <summary>
    ''' Returns the time reported by the business object. When tracing is "False" and the call
    ''' fails, the default Date value is returned.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        Dim bizObject As Object

        bizObject = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime()
        bizObject = Nothing
e_0:
    End Function


    ''' <summary>
    ''' Asks the business object whether AgentID holds the given permission on the module. LDAP
    ''' logins are checked under a shared identity, "LDAP-Agent" or "LDAP-Contact", instead of their
    ''' own id. When tracing is "False", an error returns False, which denies the action.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        Dim CurrentField As ADODB.Field
        Dim bizObject As Object


        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        bizObject = CreateObject("EasyAccess.biz")
        CheckPermissions = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

e_0:
    End Function
    ''' <summary>
    ''' Enables or disables buttons by permission after Page_Load has set them, so permissions have
    ''' the last word.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        Dim ContactLoggedIn As Boolean
        If Session("LoginType") = "Contact" Then ContactLoggedIn = True

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Me.Incident.Enabled = False
        End If


        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            SaveKnowledgebase.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            DeleteKnowledgebase.Enabled = False
        End If

        ' This runs after the Create check, so Modify alone re-enables Save even when Create is
        ' denied.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Incident") = True Then
            SaveKnowledgebase.Enabled = True
        End If


e_0:
    End Function
    ''' <summary>
    ''' Writes a script that opens the URL in a new window. JavaScriptStringEncode escapes quotes
    ''' and backslashes so the URL stays inside the script string. The script is written before the
    ''' page output.
    ''' </summary>
    Private Sub GoURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoURL.Click
        Dim NewURL As String = KBURLTextBox.Text
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(NewURL) & "')" & vbLf)
        Response.Write("</" & "script>" & vbLf)
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        ' Abandoning the session drops the login and all saved form values before returning to the
        ' login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
e_0:
    End Sub

    ''' <summary>
    ''' Reports whether the login is still active. The id is looked up first in Agents, then in
    ''' LDAPLogin when no agent row exists. A "Logged Out" status gives False. A NULL status gives
    ''' False for agents but True for LDAP logins. When tracing is "False", an error returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim bizObject As Object
        Dim Recordset As ADODB.Recordset
        Dim Permissions As String
        Dim AgentID As String

        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        AgentID = Replace(Session("LoginID"), "'", "''")
        bizObject = CreateObject("EasyAccess.biz")
        Recordset = bizObject.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset.EOF = True Then
            StillLoggedIn = False
            Recordset.Close()
            bizObject = Nothing
            bizObject = CreateObject("EasyAccess.biz")
            Recordset = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = True Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(Recordset.Fields("Status").Value) AndAlso Recordset.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
            Recordset.MoveFirst()
            If IsDBNull(Recordset.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf Recordset.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        Recordset.Close()
        bizObject = Nothing

        Exit Function
e_0:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If

        Response.Redirect("ChangePassword.aspx")
e_0:
    End Sub

    ''' <summary>
    ''' Flags the search page to show the user's open incidents and clears its stored paging.
    ''' Contacts are sent to the contact search page instead.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo e_0
        End If


        ' The form is saved to session first so it can be restored when the user returns here.
        SaveDirtyData()

        ' Priority1Redirect is set and OpenIncidentRedirect is turned off, so the search page
        ' shows priority 1 incidents rather than open ones.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
e_0:
    End Sub

    ''' <summary>
    ''' StartNewIncident tells the target page to begin an empty record. Contacts go to the service
    ''' request page, agents to the incident page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console page differs per login and is read from the session.
        Response.Redirect(Session("ConsolePage"))
    End Sub


    ''' <summary>
    ''' Each of these navigation buttons saves the form to session first. Page_Load's
    ''' RestoreDirtyData then puts the values back when the user returns to this page.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseAttachments.aspx")
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Audit.aspx")

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("KnowledgebaseAssociations.aspx")
    End Sub

    Private Sub KBSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KBSearchButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub KeywordsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeywordsButton.Click
        SaveDirtyData()
        Response.Redirect("KnowledgebaseKeywords.aspx")
    End Sub


    ''' <summary>
    ''' Copies every field into its session key, replacing any older value. On Error Resume Next
    ''' skips a field whose list has no selected item, where SelectedItem.Text raises an error. The
    ''' other fields are still saved.
    ''' </summary>
    Sub SaveDirtyData()
        On Error Resume Next

        If Not IsNothing(Product.SelectedItem.Text()) Then
            Session.Remove("KnowledgebaseProduct")
            Session.Add("KnowledgebaseProduct", Product.SelectedItem.Text())
        End If
        If Not IsNothing(Version.SelectedItem.Text()) Then
            Session.Remove("KnowledgebaseVersion")
            Session.Add("KnowledgebaseVersion", Version.SelectedItem.Text())
        End If

        If Not IsNothing(Platform.SelectedItem.Text()) Then
            Session.Remove("KnowledgebasePlatform")
            Session.Add("KnowledgebasePlatform", Platform.SelectedItem.Text())
        End If
        If Not IsNothing(Database.SelectedItem.Text()) Then
            Session.Remove("KnowledgebaseDatabase")
            Session.Add("KnowledgebaseDatabase", Database.SelectedItem.Text())
        End If
        If Not IsNothing(Status.SelectedItem.Text()) Then
            Session.Remove("KnowledgebaseStatus")
            Session.Add("KnowledgebaseStatus", Status.SelectedItem.Text())
        End If
        If Not IsNothing(KBOwner.SelectedItem.Text()) Then
            Session.Remove("KnowledgebaseOwner")
            Session.Add("KnowledgebaseOwner", KBOwner.SelectedItem.Text())
        End If


        If Not IsNothing(KBDate.Text()) Then
            Session.Remove("KnowledgebaseDate")
            Session.Add("KnowledgebaseDate", KBDate.Text())
        End If
        If Not IsNothing(IncidentID.Text()) Then
            Session.Remove("KnowledgebaseIncidentID")
            Session.Add("KnowledgebaseIncidentID", IncidentID.Text())
        End If
        If Not IsNothing(Summary.Text()) Then
            Session.Remove("KnowledgebaseSummary")
            Session.Add("KnowledgebaseSummary", Summary.Text())
        End If

        If Not IsNothing(Summary.Text()) Then
            Session.Remove("KnowledgebaseResolution")
            Session.Add("KnowledgebaseResolution", Resolution.Text())
        End If
        If Not IsNothing(Details.Text()) Then
            Session.Remove("KnowledgebaseDetails")
            Session.Add("KnowledgebaseDetails", Details.Text())
        End If
        If Not IsNothing(KBURLTextBox.Text()) Then
            Session.Remove("KnowledgebaseURL")
            Session.Add("KnowledgebaseURL", KBURLTextBox.Text())
        End If


        If Not IsNothing(KBID.Text()) Then
            Session.Remove("KnowledgebaseKBID")
            Session.Add("KnowledgebaseKBID", KBID.Text())
        End If

    End Sub

    ''' <summary>
    ''' Puts the saved values back, mirroring SaveDirtyData. For lists, item 0 is selected and its
    ''' text replaced by the saved value, the same display trick used when loading from the
    ''' database. Errors are ignored field by field.
    ''' </summary>
    Sub RestoreDirtyData()

        On Error Resume Next
        If Not IsNothing(Session("KnowledgebaseProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text() = Session("KnowledgebaseProduct")
        End If


        If Not IsNothing(Session("KnowledgebaseVersion")) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text() = Session("KnowledgebaseVersion")
        End If

        If Not IsNothing(Session("KnowledgebasePlatform")) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text() = Session("KnowledgebasePlatform")
        End If

        If Not IsNothing(Session("KnowledgebaseDatabase")) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text() = Session("KnowledgebaseDatabase")
        End If


        If Not IsNothing(Session("KnowledgebaseStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text() = Session("KnowledgebaseStatus")
        End If

        If Not IsNothing(Session("KnowledgebaseOwner")) Then
            KBOwner.Items.Item(0).Text() = Session("KnowledgebaseOwner")
            KBOwner.SelectedIndex = 0
        End If

        If Not IsNothing(Session("KnowledgebaseDate")) Then
            KBDate.Text() = Session("KnowledgebaseDate")
        End If

        If Not IsNothing(Session("KnowledgebaseIncidentID")) Then
            IncidentID.Text() = Session("KnowledgebaseIncidentID")
        End If

        If Not IsNothing(Session("KnowledgebaseSummary")) Then
            Summary.Text() = Session("KnowledgebaseSummary")
        End If

        If Not IsNothing(Session("KnowledgebaseResolution")) Then
            Resolution.Text() = Session("KnowledgebaseResolution")
        End If

        If Not IsNothing(Session("KnowledgebaseDetails")) Then
            Details.Text() = Session("KnowledgebaseDetails")
        End If
        If Not IsNothing(Session("KnowledgebaseURL")) Then
            KBURLTextBox.Text() = Session("KnowledgebaseURL")
        End If
        If Not IsNothing(Session("KnowledgebaseKBID")) Then
            KBID.Text() = Session("KnowledgebaseKBID")
        End If

    End Sub


    ''' <summary>
    ''' Asks a bizClass instance to clear the saved knowledgebase values. Any error is ignored.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next
        Dim dbc As bizClass
        dbc = New bizClass
        dbc.ClearKnowledgebaseDirtyData()
        dbc = Nothing
    End Sub

    ''' <summary>
    ''' Renders KnowledgebaseInformation.rpt for the current KBID as a PDF and sends it in place of
    ''' the page.
    ''' </summary>
    Private Sub PrintKnowledgeBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintKnowledgeBase.Click
        Dim ParameterFields As New CrystalDecisions.Shared.ParameterFields()
        Dim ParameterField As New CrystalDecisions.Shared.ParameterField()
        Dim ParameterValue As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim CRTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim myTableLogonInfos As New CrystalDecisions.Shared.TableLogOnInfos()
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo()
        Dim myReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim myTableLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo()
        Dim CRTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim ReportPath As String
        Dim CRExportPath As String
        Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim CrExportOptions As CrystalDecisions.Shared.ExportOptions

        ' The report folder is taken from the session with a trailing backslash added. If the file
        ' is not there, the app folder plus a subfolder named after Session("Version") is tried
        ' next.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportPath = Session("ReportsURL") & "\"
        Else
            ReportPath = Session("ReportsURL")
        End If

        If Not System.IO.File.Exists(ReportPath & "KnowledgebaseInformation.rpt") Then
            ReportPath = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        If Not System.IO.File.Exists(ReportPath & "KnowledgebaseInformation.rpt") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Report File could not be located. Please check your Report Configuration or contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Try
        myReportDocument.Load(ReportPath & "KnowledgebaseInformation.rpt")
        ' For MSSQL, every table in the report gets the session's server, database and
        ' credentials. Other versions use the logon stored in the report.
        If Session("Version") = "MSSQL" Then
            With myConnectionInfo
                .Password = Session("ReportDBLoginIDPassword")
                .DatabaseName = Session("ReportDatabase")
                .ServerName = Session("ReportServerName")
                .UserID = Session("ReportDBLoginID")
            End With
            CRTables = myReportDocument.Database.Tables
            For Each CRTable In CRTables
                myTableLogonInfo = CRTable.LogOnInfo
                myTableLogonInfo.ConnectionInfo = myConnectionInfo
                CRTable.ApplyLogOnInfo(myTableLogonInfo)

            Next
        End If


        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False
        ' A GUID in the file name gives each request its own temporary file, so concurrent prints
        ' do not overwrite each other.
        CRExportPath = Environ("Temp") & "\" & "CrystalReportTempFile" & System.Guid.NewGuid().ToString() & ".pdf"


        DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
        DiskOpts.DiskFileName = CRExportPath
        CrExportOptions = myReportDocument.ExportOptions
        With CrExportOptions

            .DestinationOptions = DiskOpts
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
        End With

        ParameterField.ParameterFieldName = "ReportKBID"

        ParameterValue.Value = KBID.Text

        ParameterField.CurrentValues.Add(ParameterValue)
        ParameterFields.Add(ParameterField)

        ' The report's ReportKBID parameter receives the KBID text, so the report shows the entry
        ' currently on the form.
        myReportDocument.SetParameterValue("ReportKBID", ParameterValue)

        myReportDocument.Export()

        Response.Clear()

        Response.Buffer = True

        Response.ContentType = "application/pdf"

        ' Passing True reads the whole file into memory. This lets the Finally block delete it
        ' after Response.End.
        Response.WriteFile(CRExportPath, True)

        ' Response.End aborts the thread, but the Finally block still runs. That closes the report
        ' and removes the temporary PDF.
        Response.End()

        Finally
            myReportDocument.Close()
            myReportDocument.Dispose()
            ' CRExportPath is Nothing if Load failed before the path was set, so there is nothing
            ' to delete.
            If Not CRExportPath Is Nothing Then System.IO.File.Delete(CRExportPath)
        End Try

    End Sub

    ''' <summary>
    ''' Only "Contact" logins go to the contact profile page. Every other login type, LDAP-Contact
    ''' included, goes to the agent profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")

        End If

    End Sub

    Private Sub ShowResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowResolution.Click
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Contacts return to their session console page. Everyone else goes to the incident console.
    ''' </summary>
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Registers a startup script that focuses the control by its client id. A second registration
    ''' under the same "FocusScript" key in one request is not added, so the first focus request
    ''' wins.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim s As String = "<script language='javascript'>" & _
             "document.getElementById('" + ctrl.ClientID + "').focus();" & _
             "</script>"

        Page.RegisterStartupScript("FocusScript", s)
    End Sub

    ''' <summary>
    ''' Hands this entry's resolution text and the translated "Resolved" status to the incident or
    ''' service request page through the session. That page then uses them for the incident it
    ''' shows.
    ''' </summary>
    Private Sub SelectKBResolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectKBResolution.Click
        Session.Remove("IncidentResolution")
        Session.Add("IncidentResolution", Resolution.Text)
        Session.Remove("IncidentStatus")
        Session.Add("IncidentStatus", Application(Session("Language") & " Resolved"))
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
