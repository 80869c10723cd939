Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

''' <summary>
''' Lets a user list, create, edit and delete pre-defined risk level records in the PreDefinedRisk
''' table; each record holds a risk criteria clause and a lead time, and all access goes through a
''' late-bound COM object created from the ProgID EasyAccess.biz. Page_Load loads the record whose
''' ID is kept in session into the edit fields, restores the stored grid page, calls BindData and
''' re-applies the row highlight. Clicking an ID in the grid stores that ID and its row index in
''' session and redirects back to this page, so the selection survives a full reload. Save, Clear
''' and the two-step delete (DeleteRisk, then Yes or No) reset or rewrite those same session keys,
''' which Page_Load and BindData read on the next request.
''' </summary>
Public Class PreDefinedRiskLevel
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on Init, before Page_Load, so the designer hook has finished before any session state
    ''' is read.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents ChangeSettingsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents RiskLevelCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RiskLevelCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents LeadTimeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LeadTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents MinutesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LeadTimeHelpLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveRisk As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteRisk As System.Web.UI.WebControls.Button
    Protected WithEvents ClearRisk As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents PreDefinedApprovalsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Email As System.Web.UI.WebControls.Button
    Protected WithEvents Settings As System.Web.UI.WebControls.Button
    Protected WithEvents PreDefinedTasks As System.Web.UI.WebControls.Button
    Protected WithEvents RiskLevelButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Its columns are rebuilt in code by BindData on every request; a click on the ID link raises
    ''' the command PreDefinedRiskID_Click, which DataGrid1_Click handles.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives client-side VBScript MsgBox blocks. Page_Load empties it on every request, so a
    ''' message appears only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Holds the PreDefinedRiskID of the record being edited. When it is empty SaveRisk_Click
    ''' inserts a record; otherwise it updates that record.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Runs on every request, postbacks included, before any button handler. It fills the edit
    ''' fields only on the first GET, then rebinds the grid and restores the highlight from session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The error trap is set only when the session Tracing value is the string False. Its label
        ' sits at the end of the method, so an error skips the rest of the load without a message.
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError

        ' Contact logins never see this page and are sent to their console page instead.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        'The PreviousPage variable contains the previous URL. A visit referred by this page itself keeps the earlier target.
        If Not Page.IsPostBack Then
            ' The paths are compared without regard to case. For example, arriving from
            ' AdministratorConsole.aspx stores that URL. Selecting a row redirects back here with
            ' this page as the referrer, so LastPage still holds AdministratorConsole.aspx and
            ' GoBack does not loop.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        ' Translation runs only on the first GET; later postbacks keep the translated texts
        ' through view state.
        If Session.Item("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        Dim EAObject As Object
        Dim RecordCount As Object
        Dim ADORecordset As New ADODB.Recordset
        Dim LockPreDefinedRiskLevelID As Object
        ' This key is set by DataGrid1_Click and cleared by Clear and by the confirmed delete. The
        ' fields are filled only on the first GET, so values the user types are not overwritten on
        ' postback.
        LockPreDefinedRiskLevelID = Session.Item("RecordLockPreDefinedRiskLevelID")
        If Not LockPreDefinedRiskLevelID Is Nothing And Not Page.IsPostBack Then
            Dim BindCriteriaString As String = "PreDefinedRiskID = '" & LockPreDefinedRiskLevelID & "'"
            EAObject = CreateObject("EasyAccess.biz")
            ' EAGet returns an ADO recordset. Only its first row is read.
            ADORecordset = EAObject.EAGet("PreDefinedRisk", "*", BindCriteriaString, 200, "PreDefinedRiskID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not ADORecordset.EOF Then
                ' A DBNull column leaves its textbox as it was, which is empty on the first GET.
                If Not IsDBNull(ADORecordset.Fields("RiskCriteria").Value) Then
                    RiskLevelCriteria.Text = ADORecordset.Fields("RiskCriteria").Value
                End If
                If Not IsDBNull(ADORecordset.Fields("LeadTime").Value) Then
                    LeadTime.Text = ADORecordset.Fields("LeadTime").Value
                End If
                If Not IsDBNull(ADORecordset.Fields("PreDefinedRiskID").Value) Then
                    ' Setting DBID here puts the form into update mode for SaveRisk_Click.
                    DBID.Text = ADORecordset.Fields("PreDefinedRiskID").Value
                End If
            End If
            ADORecordset.Close()
            EAObject = Nothing
        End If
        ' The stored page index must be applied before BindData, so that DataBind renders that
        ' page and not the first one.
        If Not IsNothing(Session.Item("PreDefinedRiskLevelPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("PreDefinedRiskLevelPageIndex")
        End If
        ' Binding happens on every request. Handlers that change data afterwards call BindData
        ' again or redirect.
        BindData()
        If Not IsNothing(Session.Item("HighlightedPreDefinedRiskLevelID")) Then
            ' The stored value is a row index within the current page, not a record ID. For
            ' example, clicking the third row of the second page stores 2, and the restored page
            ' index 1 brings that same row back.
            DataGrid1.SelectedIndex = Session.Item("HighlightedPreDefinedRiskLevelID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeleteRisk.Enabled = True
            ' With a row selected, the save button reads Modify and delete is allowed; otherwise
            ' it reads Save and delete is disabled.
            SaveRisk.Text = Application.Item(Session.Item("Language") & " Modify")
        Else
            DeleteRisk.Enabled = False
            SaveRisk.Text = Application.Item(Session.Item("Language") & " Save")
        End If
' The error trap jumps here, so a failed load ends quietly.
PageError:

    End Sub
    'The PageError Section is to capture in the event there is an error

    ' Subroutine to handle Language Translations
    Private Sub Translate()

        'labels
        LeadTimeHelpLabel.Text = Application.Item(Session.Item("Language") & " Lead Time is used to determine the Planned Start Date based on the Business Hours indicated by the Change Request SLA")
        ' Each lookup key is the session language, a space and the English text; a missing key in
        ' Application state yields Nothing for the Text.
        ChangeSettingsLabel.Text = Application.Item(Session.Item("Language") & " Pre-Defined Risk Level")
        RiskLevelCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Risk Level Criteria")
        PreDefinedApprovalsButton.Text = Application.Item(Session.Item("Language") & " Pre-Defined Approvals")
        PreDefinedTasks.Text = Application.Item(Session.Item("Language") & " Pre-Defined Tasks")
        LeadTimeLabel.Text = Application.Item(Session.Item("Language") & " Lead Time")
        ' The Email button is labelled for time codes, which matches the target of Email_Click.
        Email.Text = Application.Item(Session.Item("Language") & " Pre-Defined Time Codes")
        RiskLevelButton.Text = Application.Item(Session.Item("Language") & " Pre-Defined Risk Levels")
        MinutesLabel.Text = Application.Item(Session.Item("Language") & " Minutes")
        Label1.Text = Application.Item(Session.Item("Language") & " DBID")

        'buttons
        SaveRisk.Text = Application.Item(Session.Item("Language") & " Save")
        ClearRisk.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteRisk.Text = Application.Item(Session.Item("Language") & " Delete")
        ' The Yes and No texts are assigned twice with the same values; the result is unchanged.
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")

        'links
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        AdministratorConsole.Text = Application.Item(Session.Item("Language") & " Administrator Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")

    End Sub

    ' The Following subroutines handle the Toolbar Buttons 

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' This handler traps errors unconditionally, unlike the handlers that check Tracing.
        On Error GoTo PageError

        Response.Redirect("ChangePassword.aspx")
PageError:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Remove followed by Add stores a fresh string True under the key before the redirect to
        ' Search.aspx.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' This flag works the same way as the one in LinkButton2_Click, but under its own key.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' Sets the flag that goes with the redirect to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' When no LastPage was recorded, the postback simply re-renders this page.
        If Not IsNothing(Session.Item("LastPage")) Then
            Response.Redirect(Session.Item("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError

        ' The session is abandoned before the redirect, so the login page starts with fresh
        ' session state.
        Session.Abandon()
        'Go to Login page after logout
        Response.Redirect("Login.aspx")
PageError:
    End Sub

    Private Sub PreDefinedApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedApprovalsButton.Click
        Response.Redirect("PreDefinedApprovals.aspx")
    End Sub

    Private Sub PreDefinedTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedTasks.Click
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    ''' <summary>
    ''' The Settings button leads to the pre-defined costs page.
    ''' </summary>
    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("PreDefinedCosts.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'Paging subroutine to handle movement between pages on the datagrid
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The new index is stored so that Page_Load restores it on later requests. The highlight
        ' is dropped because a row index would point to a different record on another page.
        Session.Remove("PreDefinedRiskLevelPageIndex")
        Session.Add("PreDefinedRiskLevelPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedPreDefinedRiskLevelID")
        BindData()
    End Sub

    ''' <summary>
    ''' Handles grid commands. Only PreDefinedRiskID_Click is acted on, and any other command name
    ''' is ignored.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim LockPreDefinedRiskLevelID As String
        Select Case e.CommandName
            Case "PreDefinedRiskID_Click"
                'Considering the Primary key of the Table to enable record locking
                LockPreDefinedRiskLevelID = DataGrid1.DataKeys(e.Item.ItemIndex)
                Session.Remove("RecordLockPreDefinedRiskLevelID")
                Session.Add("RecordLockPreDefinedRiskLevelID", LockPreDefinedRiskLevelID)
                'Highlight the Selected Row
                Session.Remove("HighlightedPreDefinedRiskLevelID")
                ' Both keys are written before the redirect, because the reloaded page rebuilds
                ' its whole state from them.
                Session.Add("HighlightedPreDefinedRiskLevelID", e.Item.ItemIndex)
                'Redirecting to PreDefinedRiskLevel page
                Response.Redirect("PreDefinedRiskLevel.aspx")
        End Select
    End Sub

    ''' <summary>
    ''' Fetches every PreDefinedRisk row, copies it into a DataSet, rebuilds the three grid columns,
    ''' binds the grid, then sets the paging and count labels.
    ''' </summary>
    Public Sub BindData()
        ' Same conditional trap as in Page_Load, but here the handler at the end shows the error
        ' text.
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError

        Dim RecordCount As Object
        Dim EAObject As Object
        Dim DG_DBID As BoundColumn
        Dim DG_RiskCriteria As BoundColumn
        Dim DG_LeadTime As BoundColumn
        Dim DG_Button As ButtonColumn

        Dim varFrom As Integer
        Dim varTo As Integer

        Dim ADORecordset As New ADODB.Recordset

        EAObject = CreateObject("EasyAccess.biz")
        ' The criteria 1=1 matches every row. Sorting by PreDefinedRiskID descending puts the
        ' highest IDs first.
        ADORecordset = EAObject.EAGet("PreDefinedRisk", "*", "1=1", 1000, "PreDefinedRiskID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        ' This is the recordset's total, not the number of rows on the page, and it feeds the "Of"
        ' part of the count label.
        RecordCount = ADORecordset.RecordCount

        Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As New System.Data.DataSet
        ' OleDbDataAdapter.Fill converts the ADO recordset into a DataTable named Results in
        ' objDataSet.
        objDataAdapter.Fill(objDataSet, ADORecordset, "Results")
        ' The columns are cleared first so that repeated calls within one request do not add
        ' duplicate columns.
        DataGrid1.Columns.Clear()
        'Adding primary key to the datagrid. Primary key for the PreDefinedRisk table is PreDefinedRiskID
        DG_Button = New ButtonColumn
        DG_Button.HeaderText = Application.Item(Session.Item("Language") & " ID")
        DG_Button.DataTextField = "PreDefinedRiskID"
        ' DataGrid1_Click checks this command name.
        DG_Button.CommandName = "PreDefinedRiskID_Click"
        DG_Button.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(DG_Button)

        'Create a BoundColumn for Risk Criteria field to dataGrid1 control
        DG_RiskCriteria = New BoundColumn()
        DG_RiskCriteria.HeaderText = Application.Item(Session.Item("Language") & " Risk Criteria")
        DG_RiskCriteria.DataField = "RiskCriteria"
        DataGrid1.Columns.Add(DG_RiskCriteria)

        'Create a BoundColumn for LeadTime field to dataGrid1 control
        DG_LeadTime = New BoundColumn()
        DG_LeadTime.HeaderText = Application.Item(Session.Item("Language") & " Lead Time")
        DG_LeadTime.DataField = "LeadTime"
        DataGrid1.Columns.Add(DG_LeadTime)

        ' Tables(0) is the Results table filled above.
        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()

        ' Items.Count counts only the rows rendered on the current page.
        If DataGrid1.Items.Count = 0 Then
            'Display Page of Information
            PageLabel1.Visible = False

            'Disable the grid is there are no records to view
            DataGrid1.Visible = False

            'No records found in DB based on the current search criteria
            If Left(Session.Item("gbl_SearchCriteriaString"), 3) = "1=2" Then
                'Do not display any message when no records were found based on page entry only, not search
                NumFoundLabel.Text = ""
            Else
                ' The message is shown unless the session search criteria starts with 1=2.
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Pre-Defined Risks found.")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            'Display Page of Information
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session.Item("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            'Enable the grid - if disabled
            DataGrid1.Visible = True

            'Number of Records Found in DB based on the current search criteria
            varFrom = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            ' The start assumes ten rows per page. For example, page index 2 showing 4 rows gives
            ' varFrom = 3*10-9 = 21 and varTo = 21+4-1 = 24.
            varTo = varFrom + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & varFrom & "-" & varTo & " " & Application.Item(Session.Item("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ' Dispose runs on both the normal path and the error path.
        objDataAdapter.Dispose()
        EAObject = Nothing
        ' Exit Sub keeps the normal path out of the error handler below.
        Exit Sub

PageError:
        ' The error text goes inside a VBScript string literal, so double quotes are doubled and
        ' CR and LF become spaces, which keeps the script on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
        ' objDataAdapter is declared with New at the top, so it is created before any later step
        ' can fail.
        If Not objDataAdapter Is Nothing Then objDataAdapter.Dispose()
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Goes to whichever console page the session recorded.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    ''' <summary>
    ''' This is the second step of the delete. It acts only on a row picked in the grid, not on a
    ''' record that was just inserted.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError

        Dim SQLCriteria As String
        Dim EAObject As Object
        Dim ReturnCode As Object
        ' Delete requires the highlight key from DataGrid1_Click; without it the user is asked to
        ' select a row first.
        If IsNothing(Session.Item("HighlightedPreDefinedRiskLevelID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a Pre-Defined Risk Level to delete.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The ID is placed in the criteria unquoted, while Page_Load quotes it as text.
        SQLCriteria = "PreDefinedRiskID = " & Session.Item("RecordLockPreDefinedRiskLevelID")
        EAObject = CreateObject("EasyAccess.biz")
        ReturnCode = EAObject.EADelete("PreDefinedRisk", SQLCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        EAObject = Nothing

        ' After a delete the grid returns to its first page, because the old page may no longer
        ' exist.
        Session.Remove("PreDefinedRiskLevelPageIndex")
        Session.Add("PreDefinedRiskLevelPageIndex", 0)

        Session.Remove("RecordLockPreDefinedRiskLevelID")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedPreDefinedRiskLevelID")

        ' These resets cover the current response. The redirect that follows makes Page_Load start
        ' again from the cleared session keys.
        DBID.Text = ""
        RiskLevelCriteria.Text = ""
        LeadTime.Text = ""
        DeleteRisk.Enabled = False
        DeleteRisk.Text = Application.Item(Session.Item("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
        ' The redirect turns the postback into a GET, so the refreshed grid and empty fields come
        ' from Page_Load.
        Response.Redirect("PreDefinedRiskLevel.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Puts the form back into insert mode and clears the selection, the stored page and the record
    ''' ID.
    ''' </summary>
    Private Sub ClearRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearRisk.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        RiskLevelCriteria.Text = ""
        LeadTime.Text = ""
        DBID.Text = ""
        DeleteRisk.Text = Application.Item(Session.Item("Language") & " Delete")
        DeleteRisk.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        SaveRisk.Text = Application.Item(Session.Item("Language") & " Save")

        Session.Remove("PreDefinedRiskLevelPageIndex")
        Session.Add("PreDefinedRiskLevelPageIndex", 0)
        Session.Remove("RecordLockPreDefinedRiskLevelID")
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedPreDefinedRiskLevelID")
        ' Rebinds at page 0, because the Page_Load bind of this request used the earlier page.
        BindData()
PageError:

    End Sub

    ''' <summary>
    ''' Cancels the confirmation, turning delete back on and the Yes and No buttons off.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteRisk.Text = Application.Item(Session.Item("Language") & " Delete")
        DeleteRisk.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' The first step of the delete only arms Yes and No; nothing is deleted until Yes_Click.
    ''' </summary>
    Private Sub DeleteRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRisk.Click
        DeleteRisk.Enabled = False
        DeleteRisk.Text = Application.Item(Session.Item("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    Private Sub SaveRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveRisk.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError
        ' Each entry is a "column = 'value'" assignment for EASave or EAUpdate. Only the first two
        ' slots are filled here, and the rest stay Nothing.
        Dim DBCriteria(0 To 255) As Object
        Dim DBValues(0 To 255) As Object
        Dim EAObject As Object
        Dim ReturnCode As Object
        Dim LoginID As String
        Dim RecordLockPreDefinedRiskLevelID As Object

        'to check all the mandatory fields are available
        If Trim(RiskLevelCriteria.Text) = "" Then
            ' The checks run in order and stop at the first failure: blank criteria, criteria
            ' rejected by CheckCriteria, blank lead time, and a lead time that is not a whole
            ' number.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Risk level Criteria.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf CheckCriteria("Change", RiskLevelCriteria.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " The Risk Level Criteria is not valid. Please use SQL Where clause syntax.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(LeadTime.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Lead Time.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNumeric(Trim(LeadTime.Text)) OrElse Trim(LeadTime.Text) Like "*[!0-9]*" Then
            ' The Like pattern matches any non-digit character. "15" passes, but "1.5", "-3" and
            ' "1e3" fail even though IsNumeric accepts them.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Lead Time as a whole number.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            'Mandatory fields are available, it can insert / Update the row
        End If

        ' Single quotes in the text are doubled. For example, Impact = 'High' is stored as
        ' RiskCriteria = 'Impact = ''High'''.
        DBCriteria(0) = "RiskCriteria = '" & Replace(RiskLevelCriteria.Text, "'", "''", 1, -1, CompareMethod.Binary) & "'"
        ' After the validation above this condition always holds, so the lead time entry is always
        ' set.
        If Not IsNothing(LeadTime.Text) And Trim(LeadTime.Text) <> "" Then
            DBCriteria(1) = "LeadTime = '" & Replace(LeadTime.Text, "'", "''", 1, -1, CompareMethod.Binary) & "'"
        End If
        EAObject = CreateObject("EasyAccess.biz")
        ' An empty DBID, as after Clear or on a first visit with no selection, means insert.
        If DBID.Text = "" Then
            'insert
            ReturnCode = EAObject.EASave("PreDefinedRisk", "PreDefinedRiskID", DBCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' EASave's return value is kept as the new ID, so pressing Save again updates this
            ' record instead of inserting another one.
            DBID.Text = ReturnCode
        Else
            'update
            RecordLockPreDefinedRiskLevelID = DBID.Text
            LoginID = Session.Item("LoginID")

            ' Val turns the ID text into a number for the where clause, for example "42" becomes
            ' 42.
            ReturnCode = EAObject.EAUpdate(RecordLockPreDefinedRiskLevelID, "PreDefinedRisk", "PreDefinedRiskID = " & Val(RecordLockPreDefinedRiskLevelID), LoginID, DBCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        End If

        EAObject = Nothing

        'to display, when clicked on save button the current page should be displayed with newly added record 
        '(or) updated records in the PreDefinedRiskLevel grid

        BindData()
        ' The form stays in modify mode on the saved record, with delete enabled.
        SaveRisk.Text = Application.Item(Session.Item("Language") & " Modify")
        DeleteRisk.Enabled = True
        Exit Sub
' The message is built the same way as in BindData.
PageError:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Passes the module name and the criteria text to the COM object and returns its verdict. If
    ''' that call fails while the error trap is set, the function returns False, which
    ''' SaveRisk_Click reports as invalid criteria.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo PageError

        Dim ReturnCode As Boolean
        Dim EAObject As Object
        EAObject = CreateObject("EasyAccess.biz")
        ReturnCode = EAObject.CheckCriteria(EAModule, Criteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        CheckCriteria = ReturnCode
        EAObject = Nothing
' The normal path also reaches this label, and Exit Function then returns the value already
' assigned.
PageError:
        Exit Function
    End Function
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Opens the help console page.
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
