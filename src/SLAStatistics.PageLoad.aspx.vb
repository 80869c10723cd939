' Serves the load of an SLA statistics page. It first checks session state: contact logins go to
' their console page, and missing or timed-out logins go to Login.aspx. It then sets the session
' culture and translates captions on the first request. Next it fills the module, status and SLA
' dropdowns once, and rebinds the grid if a query result is held in session. The paging handler
' saves the chosen grid page in session so that later loads can restore it.
Imports System
Imports ADODB
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With tracing off, any runtime error jumps to ErrorHandler and ends the load silently;
        ' with any other value, errors propagate.
        If Session("Tracing") = "False" Then 'If tracing is disabled then leave the page quietly on errors.
            On Error GoTo ErrorHandler
        End If

        ' Contact and LDAP-Contact logins never stay on this page and are sent to their console
        ' page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        'Clear the error message.
        ErrorMessage.Text = ""

        'Set the LCID for unicode based on the language option selected on the login page.
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 leaves the session culture unchanged.
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ' LDAP-Agent logins skip the timeout check, so for them only the LoggedIn test above
        ' applies.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then 'check that the session hasn't timed out.
            Response.Redirect("Login.aspx")
        End If

        'Translate the page if necessary.
        If Session("Language") <> "English" And Not Page.IsPostBack Then 'Do not translate if the language option selected is English or on a postback.
            ' Runs only on a first request in a non-English language, never on postbacks.
            Translate()
        End If

        Dim ea As Object
        Dim rsca As New ADODB.Recordset

        ' The list is filled only while it is empty, so a load that already finds items does not
        ' add duplicates; the blank entry always sits at index 0.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")

            ea = CreateObject("EasyAccess.biz")
            ' Asks the business object for up to 100 licensed modules in ascending order, passing
            ' the caller's login type, ID and session ID.
            rsca = ea.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' MoveFirst is called only when rows exist; the loop then adds each row's EAModule
            ' value until EOF.
            If Not rsca.EOF Then
                rsca.MoveFirst()
            End If

            While Not rsca.EOF
                EAModule.Items.Add(rsca.Fields("EAModule").Value)
                rsca.MoveNext()
            End While
            rsca.Close()
            ea = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Status.Items.Add("Violation")
            Status.Items.Add("Within")
            Status.SelectedIndex = 0
        End If

        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")

            ea = CreateObject("EasyAccess.biz")
            ' The same pattern as above, but for enabled SLAs, with a limit of 9999 rows.
            rsca = ea.EAGet("SLA", "SLAName", "Enabled = 'True'", 9999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsca.EOF Then
                rsca.MoveFirst()
            End If

            While Not rsca.EOF
                SLA.Items.Add(rsca.Fields("SLAName").Value)
                rsca.MoveNext()
            End While
            rsca.Close()
            ea = Nothing
        End If

        ' A stored SLAStats entry means a query has been run, so the grid is rebound on every
        ' load.
        If Not IsNothing(Session("SLAStats")) Then 'If the user has done a query then update the datagrid.
            BindData()

            If Not IsNothing(Session("SLAStatisticsDatagridPage")) Then 'If the user is re-displaying a datagrid with more than one page then if the user has already changed the datagrid's current page then re-display the datagrid changed page
                DataGrid1.CurrentPageIndex = CInt(Session("SLAStatisticsDatagridPage"))
            End If
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Translate()


        ' Each caption is read from Application state under the language name, a space and the
        ' English text, for example "Spanish Status" for Label3.
        Label1.Text = Application.Item(Session("Language") & " Service Level Agreement Statistics")
        Label2.Text = Application.Item(Session("Language") & " EAModule")
        Label5.Text = Application.Item(Session("Language") & " SLA")
        Label3.Text = Application.Item(Session("Language") & " Status")
        StartDateLabel.Text = Application.Item(Session("Language") & " Start Date")
        Label4.Text = Application.Item(Session("Language") & " End Date")
        Button1.Text = Application.Item(Session("Language") & " Show current SLA Metrics")
        Clear.Text = Application.Item(Session("Language") & " Clear")
        PrintReport.Text = Application.Item(Session("Language") & " Print Report")
        OutstandingSLAEntries.Text = Application.Item(Session("Language") & " Show Outstanding SLA Entries")
        ShowSLAEntries.Text = Application.Item(Session("Language") & " Show SLA Entries")
        ShowCompletedSLAEntries.Text = Application.Item(Session("Language") & " Show Completed SLA Entries")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SLAConsole.Text = Application.Item(Session("Language") & " Service Level Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ShowSLAViolations.Text = Application.Item(Session("Language") & " Show Current Violations")

    End Sub

    ''' <summary>
    ''' Handles grid page changes by applying the new index, saving it in session for Page_Load, and
    ''' rebinding the grid.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SLAStatisticsDatagridPage")
        Session.Add("SLAStatisticsDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

End Class
