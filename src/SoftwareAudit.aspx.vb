' Shows the change history of the software record held in session under "RecordLockSoftwareID" as
' a paged grid, with links to that record's other pages and to the consoles. Page_Load turns away
' contact logins, applies the session culture, translates link captions on the first request, and
' then calls BindData. If the stored ID is -1, it shows a license-expired message box instead.
' BindData fetches audit rows through a COM object created by its ProgID, copies the ADODB
' recordset into a DataSet, HTML-encodes the values, rebuilds the grid columns and fills the
' paging labels. Every piece of state is read from Session, and every caption comes from
' Application entries keyed by language.
Imports ADODB
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

''' <summary>
''' Holds no state of its own between requests; the current record, the language and the flags all
''' travel in Session.
''' </summary>
Public Class SoftwareAudit
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "


    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load; it only calls the empty designer hook.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Decides whether the audit grid is shown, or whether a message or a redirect replaces it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lngSoftwareID
        Dim Sysadmin

        ' When Tracing is "False", any runtime error jumps to ExitControl and the page renders
        ' whatever was set up to that point; with any other value, errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ExitControl

        ' Contact logins never see audit history; they are sent to their console page before
        ' anything is bound.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' An LCID of 0 leaves the request's default culture in place; any other value changes date
        ' formatting, such as the AuditDate column.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ErrorMessage.Text = ""

        If Not IsNothing(Session("CurrentSoftware")) Then
            AuditLabel.Text = Application.Item(Session("Language") & " Audit for Software") & " " & Session("CurrentSoftware")
        Else
            AuditLabel.Text = Application.Item(Session("Language") & " Software Audit")

        End If


        ' lngSoftwareID stays unset when no record is in session, so neither the -1 branch nor
        ' BindData below runs.
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            lngSoftwareID = Session("RecordLockSoftwareID")
        End If

        ' Runs only on the first request, because the LinkButtons keep their translated Text
        ' across postbacks.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If


        ' A stored ID of -1 marks an expired license; the message is injected as a client-side
        ' VBScript MsgBox through the ErrorMessage label, and binding is skipped.
        If lngSoftwareID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        If Not lngSoftwareID Is Nothing Then
            BindData()
        End If
ExitControl:
    End Sub




    ''' <summary>
    ''' Each caption is read from Application under the key "&lt;Language&gt; &lt;English text&gt;";
    ''' for example, with Language "French" the Search link reads the entry "French Search".
    ''' </summary>
    Private Sub Translate()
        'Call from page load if language  <> English 
        '----------------------------------------------
        Me.SoftwareSearch.Text = Application.Item(Session("Language") & " Search")
        Me.Software.Text = Application.Item(Session("Language") & " Software")
        Me.Components.Text = Application.Item(Session("Language") & " Licenses")
        Me.Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Me.Finances.Text = Application.Item(Session("Language") & " Finances")
        Me.Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session("Language") & " Audit")
        Me.Schedule.Text = Application.Item(Session("Language") & " Schedule")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.SoftwareConsole.Text = Application.Item(Session("Language") & " Asset Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.CreateNewSoftware.Text = Application.Item(Session("Language") & " Create New Software")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub

    ''' <summary>
    ''' The session is abandoned before the redirect, so the record lock ID and every flag are gone
    ''' when Login.aspx loads.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Session.Abandon()
        Response.Redirect("Login.aspx")
ExitControl:
    End Sub
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Software.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub


    ''' <summary>
    ''' The DataGrid does not keep its data source between requests, so the grid must be rebound
    ''' after the page index changes, or the new page would render empty.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Refresh the DataGrid
        BindData()
    End Sub

    ''' <summary>
    ''' Responds to the "AuditField_Click" command that BindData assigns to the Field button column,
    ''' and reads the data key of the clicked row.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If e.CommandName = "AuditField_Click" Then

            Dim ID As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))

        End If

    End Sub

    ''' <summary>
    ''' Re-queries on every call, so the first load and each page change both show current audit
    ''' rows for the record in session.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Dim strWhere As String
        Dim lngSoftwareID
        Dim adoRs As ADODB.Recordset
        Dim adoCmd As ADODB.Command
        Dim objComp
        Dim objAudit As Object


        adoRs = New ADODB.Recordset

        ' Exits without touching the grid when no record is selected, leaving whatever the page
        ' already shows.
        If Session("RecordLockSoftwareID") Is Nothing Then
            Exit Sub
        Else
            lngSoftwareID = Session("RecordLockSoftwareID")
        End If

        ' Build WHERE clause.

        strWhere = "ID = " & lngSoftwareID & " And EAModule = 'Software'"

        Dim maxrows

        maxrows = Session("MaxRows")
        Dim SortField
        Dim SortOrder
        SortField = Session("gbl_SortByField")
        SortOrder = Session("gbl_SortByOrder")

        objAudit = CreateObject("BeldaLia.biz")
        ' Asks for every column of the Audit table, newest change first, with 9999 passed as the
        ' row-count argument, and passes the caller's login type, login ID and session ID along
        ' with the query.
        adoRs = objAudit.EAGet("Audit", "*", strWhere, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim numFound
        ' The count is taken from the recordset before the copy and later serves as the "of N"
        ' total.
        numFound = adoRs.RecordCount

        'Bind the Data Grid
        Dim dataAdapt As New OleDbDataAdapter
        Dim ds As New DataSet()
        ' The OleDb adapter's overload for ADO recordsets copies the rows into a table named
        ' "Results", which the grid binds as Tables(0).
        dataAdapt.Fill(ds, adoRs, "Results")
        Dim auditRow As DataRow
        For Each auditRow In ds.Tables(0).Rows
            ' The before and after values are encoded so that markup stored in an audited field
            ' displays as text. DBNull values are skipped because CStr cannot convert them.
            If Not IsDBNull(auditRow("BeforeValue")) Then auditRow("BeforeValue") = Server.HtmlEncode(CStr(auditRow("BeforeValue")))
            If Not IsDBNull(auditRow("AfterValue")) Then auditRow("AfterValue") = Server.HtmlEncode(CStr(auditRow("AfterValue")))
        Next

        ' Columns are added in code, so they are cleared first; otherwise each rebind during
        ' paging would append a second set.
        DataGrid1.Columns.Clear()
        'Bind the Data Grid
        Dim col7 As ButtonColumn = New ButtonColumn
        col7.HeaderText = Application.Item(Session("Language") & " Field")
        col7.DataTextField = "AuditField"
        ' This command name is what DataGrid1_Click checks for.
        col7.CommandName = "AuditField_Click"
        col7.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(col7)

        Dim col8 As BoundColumn = New BoundColumn
        col8.HeaderText = Application.Item(Session("Language") & " Agent")
        col8.DataField = "AgentID"
        DataGrid1.Columns.Add(col8)

        Dim col1 As BoundColumn = New BoundColumn
        col1.HeaderText = Application.Item(Session("Language") & " Before Value")
        col1.DataField = "BeforeValue"
        DataGrid1.Columns.Add(col1)

        Dim col2 As BoundColumn = New BoundColumn
        col2.HeaderText = Application.Item(Session("Language") & " AfterValue")
        col2.DataField = "AfterValue"
        DataGrid1.Columns.Add(col2)


        Dim col3 As BoundColumn = New BoundColumn
        col3.HeaderText = Application.Item(Session("Language") & " AuditDate")
        col3.DataField = "AuditDate"
        DataGrid1.Columns.Add(col3)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()
        ' With no rows, the grid and page label are hidden. The message is left blank when the
        ' stored search criteria start with "1=2", and otherwise reads "No Search Results".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            Dim x As Integer
            ' Row numbers are computed as if each page holds 20 rows. On the second page (index 1)
            ' with 20 items, x = 2*20-19 = 21 and y = 21+20-1 = 40; a last page holding 17 items
            ' gives 41-57.
            x = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            Dim y As Integer
            y = x + DataGrid1.Items.Count - 1
            ' The total comes from the recordset count, so with 57 rows the label reads
            ' "Displaying 41-57 Of 57".
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & x & "-" & y & " " & Application.Item(Session("Language") & " Of") & " " & numFound
            NumFoundLabel.ForeColor = Color.White
        End If

        dataAdapt.Dispose()

        objAudit = Nothing

ExitControl:
    End Sub


    ''' <summary>
    ''' Sets the StartNewIncident flag to "True" before moving to the incident page; removing the
    ''' key first replaces any earlier value.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' Leaves Priority1Redirect as "True" in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Leaves OpenIncidentRedirect as "True" in session before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

 
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")

    End Sub

  
    Private Sub SoftwareSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareSearch.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareSearch.aspx")
ExitControl:
    End Sub

    Private Sub Software_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Software.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("Software.aspx")
ExitControl:
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareLicenses.aspx")
ExitControl:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareAttributes.aspx")
ExitControl:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareFinance.aspx")
ExitControl:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareSchedule.aspx")
ExitControl:
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareAssociations.aspx")
ExitControl:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareAttachments.aspx")
ExitControl:
    End Sub
    ''' <summary>
    ''' Redirects to this same page, so it loads as a fresh request: the captions are translated
    ''' again and paging starts from the first page.
    ''' </summary>
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("SoftwareAudit.aspx")
ExitControl:
    End Sub

    ''' <summary>
    ''' Drops the pending lock attempt and any highlighted component, sets both StartNewSoftware and
    ''' CreateNewSoftware to "True", clears the grid, disables the record tabs, and then moves to
    ''' Software.aspx.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If Session("Tracing") = "False" Then On Error GoTo ExitControl

        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        'Clear out any previously selected record
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False

        Session.Remove("SoftwareHighlightedComponentID")
        Response.Redirect("Software.aspx")
ExitControl:
    End Sub

    ''' <summary>
    ''' Session keys ignore case, so "RecordlockSoftwareID" removes the current software record ID
    ''' as well. These removals run before the error trap is set, so a failure here is not caught by
    ''' ExitControl.
    ''' </summary>
    Private Sub CreateNewComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponents.Click
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewComponent")

        Session.Add("StartNewComponent", "True")
        If Session("Tracing") = "False" Then On Error GoTo ExitControl
        Response.Redirect("Component.aspx")
ExitControl:
    End Sub

    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub


End Class
