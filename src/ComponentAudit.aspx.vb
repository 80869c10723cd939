' Shows the audit history of the component whose ID is held in session under
' RecordLockComponentID, and offers buttons and links to the other component, asset and account
' pages. Page_Load sets the locale and heading, sends contact logins to their console, translates
' captions on the first non-English request, and calls BindData when a component ID is present.
' BindData asks a COM business object for matching Audit rows, copies the ADO recordset into a
' DataSet, rebuilds the grid columns and fills the count labels. On a paging postback, Page_Load
' binds first and DataGrid1_Paged binds again. The navigation handlers mostly just redirect, and
' some first reset session flags that the target page reads.
Imports System.Drawing

Public Class ComponentAudit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents AuditLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' BindData clears and re-adds all five columns on each bind, so the columns shown always come
    ''' from code, and its paging event is handled by DataGrid1_Paged.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Component As System.Web.UI.WebControls.Button
    Protected WithEvents Asset As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewComponent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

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
        If Session.Item("Tracing") = "False" Then
            ' When the session's Tracing value is the string "False", any runtime error jumps to
            ' ErrorTrap, which just ends the Sub, so the page renders without the grid; any other
            ' value lets errors surface normally.
            On Error GoTo ErrorTrap
        End If
        'user code to initialize the page here
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Cleared on each request so a script written into the literal on an earlier request is
        ' not shown again.
        ErrorMessage.Text = ""
        'set locale ID to the user's locale ID
        If IsNothing(Session.Item("LCID")) = False Then
            ' An LCID of 0 is treated as unset; otherwise the session locale follows the user's
            ' stored locale ID, which affects culture-dependent formatting such as the AuditDate
            ' values.
            If Session.Item("LCID") <> 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If
        ' Heading text comes from Application entries keyed by the language name, a space and an
        ' English phrase, e.g. "English Audit History for Component", with the current component
        ' value appended.
        If IsNothing(Session("CurrentComponent")) = False Then
            AuditLabel.Text = Application.Item(Session.Item("Language") & " Audit History for Component") & " " & Session.Item("CurrentComponent")
        Else
            AuditLabel.Text = Application.Item(Session.Item("Language") & " Audit History")
        End If
        Dim sKeyId
        ' This entry holds the component ID that BindData filters on; when it is absent sKeyId
        ' stays Nothing and Page_Load returns before binding.
        If IsNothing(Session.Item("RecordLockComponentID")) = False Then
            sKeyId = Session.Item("RecordLockComponentID")
        Else
            'can't search for incident ID=nothing
        End If
        ' Translation runs only on the first request, and the captions it sets are kept across
        ' postbacks through view state. It also overwrites the heading set above with the
        ' translated Component Audit text, so a first non-English visit shows that heading without
        ' the component value.
        If Session.Item("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If

        If sKeyId Is Nothing Then
            Exit Sub
        End If
        ' An ID of -1 is handled as a license-expiry state: a client-side VBScript message box is
        ' written into the ErrorMessage literal instead of binding the grid.
        If sKeyId = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Your current license has expired. Please contact Sample Vendor Inc. at 555-0100 or 555-0199 or visit our web site at http://www.vendor.example "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'this is for when the user clicks the "next page" link and it calls Handles MyBase.Paged in this class
        If Not sKeyId Is Nothing Then
            BindData()
        End If

        Exit Sub
ErrorTrap:
    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under the session language name, a space and
    ''' the English caption; when an entry is missing, the Nothing it returns leaves that control's
    ''' text empty.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Component.Text = Application.Item(Session.Item("Language") & " Component")
        Asset.Text = Application.Item(Session.Item("Language") & " Asset")
        Attributes.Text = Application.Item(Session.Item("Language") & " Attributes")
        Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        CreateNewComponent.Text = Application.Item(Session.Item("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session.Item("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session.Item("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        AuditLabel.Text = Application.Item(Session.Item("Language") & " Component Audit")
    End Sub

    'This will log the user out of the web site. We are using the <session> tag in the 
    'global.asax file, so when the user "abandons" the session the Session_End event is
    'triggered
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        ' Abandon takes effect once this request ends, so the redirect to Login.aspx arrives with
        ' new, empty session state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorTrap:
    End Sub

    'This is the "Back" Button
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Component.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console target is per user, read from session rather than fixed.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old page index before this postback event
    ''' runs, so this second BindData is what renders the requested page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Select Case e.CommandName
            Case "AuditField_Click"
                Dim DataKey As String = DataGrid1.DataKeys(e.Item.ItemIndex)
        End Select
    End Sub

    ''' <summary>
    ''' Refetches every matching audit row on each call and lets the DataGrid's built-in paging pick
    ''' the current page. Both Page_Load and DataGrid1_Paged rely on it rebuilding the columns from
    ''' scratch.
    ''' </summary>
    Sub BindData()
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If

        Dim oRs As New ADODB.Recordset
        Dim sSearchCriteria As String
        Dim sKeyID
        Dim vTemp2
        Dim vTemp4
        Dim oEAService
        Dim vNumRecords

        ' The component ID is read from session rather than passed in, so the paging event can
        ' call this without arguments.
        If IsNothing(Session.Item("RecordLockComponentID")) = False Then
            sKeyID = Session.Item("RecordLockComponentID")
        Else
            Exit Sub 'can't search for incident ID=nothing
        End If
        ' The filter is built by concatenation. For example, ID 42 gives "ID = 42 And EAModule =
        ' 'Component'", which limits the audit rows to those recorded for components.
        sSearchCriteria = "ID = " & sKeyID & " And EAModule = 'Component'"

        vTemp2 = Session.Item("MaxRows")
        vTemp4 = Session.Item("gbl_SortByField")
        Dim sOrderByDirection = Session.Item("gbl_SortByOrder")

        ' Late-bound COM object created from its ProgID. EAGet returns an ADO Recordset of Audit
        ' rows matching the filter, newest first by AuditDate, and also receives the login type,
        ' login ID and session ID.
        oEAService = CreateObject("BeldaLia.biz")
        oRs = oEAService.EAGet("Audit", "*", sSearchCriteria, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The recordset total is kept for the "Displaying x-y Of n" label, because the grid's
        ' Items hold only the current page.
        vNumRecords = oRs.RecordCount

        Dim da As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter()
        Dim ds As DataSet = New DataSet()
        ' OleDbDataAdapter.Fill with an ADO Recordset copies its rows into a new table named
        ' Results, the only table in ds.
        da.Fill(ds, oRs, "Results")

        ' Without clearing, each call would append another five columns, and BindData runs twice
        ' on a paging postback.
        DataGrid1.Columns.Clear()

        ' The Field column is a ButtonColumn, so each field name renders as a clickable link that
        ' raises the AuditField_Click command through the grid's item command event.
        Dim buttoncolumn As New System.Web.UI.WebControls.ButtonColumn
        buttoncolumn.HeaderText = Application.Item(Session.Item("Language") & " Field")
        buttoncolumn.DataTextField = "AuditField"
        buttoncolumn.CommandName = "AuditField_Click"
        buttoncolumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(buttoncolumn)

        Dim boundcolumn As New System.Web.UI.WebControls.BoundColumn
        boundcolumn.HeaderText = Application.Item(Session.Item("Language") & " Agent")
        boundcolumn.DataField = "AgentID"
        DataGrid1.Columns.Add(boundcolumn)

        Dim boundcolumn3 As New System.Web.UI.WebControls.BoundColumn
        boundcolumn3.HeaderText = Application.Item(Session.Item("Language") & " Before Value")
        boundcolumn3.DataField = "BeforeValue"
        DataGrid1.Columns.Add(boundcolumn3)

        Dim boundcolumnx As New System.Web.UI.WebControls.BoundColumn
        boundcolumnx.HeaderText = Application.Item(Session.Item("Language") & " AfterValue")
        boundcolumnx.DataField = "AfterValue"
        DataGrid1.Columns.Add(boundcolumnx)

        Dim boundcolumn4 As New System.Web.UI.WebControls.BoundColumn
        boundcolumn4.HeaderText = Application.Item(Session.Item("Language") & " AuditDate")
        boundcolumn4.DataField = "AuditDate"
        DataGrid1.Columns.Add(boundcolumn4)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()
        ' After DataBind, Items.Count is the row count on the current page only, so zero means the
        ' whole result is empty.
        If DataGrid1.Items.Count = 0 Then
            Me.PageLabel1.Visible = False
            DataGrid1.Visible = False
            'if the listbox is empty and we are doing a search
            If (Left(Session("gbl_SearchCriteriaString"), 3) = "1=2") Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, hence the +1; for example, index 2 of 5 pages reads
            ' Viewing Page 3 Of 5.
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session.Item("Language") & " Of") & " " & DataGrid1.PageCount

            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim iStartTicketNumber As Integer
            Dim iEndTicketNumber As Integer
            ' Numbering counts 20 rows per page. Page index 2 starts at (3*20)-19 = 41, and with 7
            ' items on that page the end is 41+7-1 = 47, shown as 41-47 Of the recordset total.
            iStartTicketNumber = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            iEndTicketNumber = iStartTicketNumber + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & iStartTicketNumber & "-" & iEndTicketNumber & " " & Application.Item(Session.Item("Language") & " Of") & " " & vNumRecords
            NumFoundLabel.ForeColor = Color.White
        End If

        da.Dispose() 'fixes a memory leak
        oEAService = Nothing

Exit Sub
ErrorTrap:
        ' The error text is HTML-encoded before it goes into the label, and the grid is left as it
        ' was when the error occurred.
        NumFoundLabel.Text = Server.HtmlEncode(Err.Description)
        NumFoundLabel.ForeColor = Color.White
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'start a new incident
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' This handler and the tab buttons below share one pattern: an optional error trap, then a
    ''' redirect to the matching component page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentSearch.aspx")
ErrorTrap:
    End Sub

    Private Sub Component_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Component.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("Component.aspx")
ErrorTrap:
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentAsset.aspx")
ErrorTrap:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentAttributes.aspx")
ErrorTrap:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentFinances.aspx")
ErrorTrap:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentAssociations.aspx")
ErrorTrap:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Response.Redirect("ComponentAttachments.aspx")
ErrorTrap:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        ' Redirects to this same page, which reloads it for the component still held in session.
        Response.Redirect("ComponentAudit.aspx")
ErrorTrap:
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        'when we go to the Component page, a record lock exception will be thrown because it will think we are clicking
        'somehwere on the component page and that the RecordLockComponentIDTryAndGetLock session is set
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        'remove session variables not required
        Session.Remove("RecordlockComponentID")
        ' The highlighted component is cleared, and StartNewComponent is set to "True" as the flag
        ' Component.aspx receives.
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        Response.Redirect("Component.aspx")
ErrorTrap:
    End Sub

    'this will go directly to the Asset Page so we can create a new asset for a component
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorTrap
        End If
        Session.Remove("RecordLockAssetIDTryAndGetLock") 'prevents record locking exception
        'remove session variables not required
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        ' StartNewAsset and CreateNewAsset are both set to "True", and the asset lock and
        ' highlight entries are removed, before the redirect to Asset.aspx.
        Session.Add("StartNewAsset", "True")
        'the CreateNewAsset variable is what tells the asset.aspx page to go into "add mode"
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        'remove session variables not required
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
ErrorTrap:
    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
