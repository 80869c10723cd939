Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Net.Mail


Partial Public Class Agents
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Deletes the agent shown on the form, then blanks every field and resets the paging and
    ''' selection session values, so Agents.aspx comes back on page one with nothing picked. The
    ''' deleteAgent result in RetVal is not checked. When trapping is on, an error jumps to
    ''' ErrorHandler, which leaves Delete enabled so the user can try again.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click

        'if they are in tracing mode, don't trap errors
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim RetVal As Object
        Dim strAgentID As String
        Dim objBiz As Object
        Dim objRS As New ADODB.Recordset

        ' Single quotes in the ID are doubled, the same escaping this page uses for values placed
        ' inside quoted SQL text, so O'Neil is sent as O''Neil.
        strAgentID = Replace(LoginID.Text, "'", "''")

        objBiz = CreateObject("EasyAccess.biz")

        With objBiz
            RetVal = .deleteAgent(strAgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        objBiz = Nothing

        LoginID.Text = ""
        AgentName.Text = ""
        CreateDate.Text = ""
        AgentEmail.Text = ""
        Phone.Text = ""
        ' These lists are cleared by blanking the text of their first item, so each must hold at
        ' least one item. An empty list raises an error here.
        Manager.Items.Item(0).Text = ""
        Location.Text = ""
        Password.Text = ""
        Availability.Items.Item(0).Text = " "
        NotificationMethod.Items.Item(0).Text = " "
        AgentGroupList.Items.Clear()
        AgentPermissions.Items.Clear()
        AssignmentCount.Text = ""
        dbid.Text = ""

        ' After a delete, Delete, Yes, No and Print are all disabled, because no agent is loaded
        ' any more.
        DeleteAgent.Text = "Delete Agent"
        Yes.Enabled = False
        No.Enabled = False
        DeleteAgent.Enabled = False

        PrintAgentInfo.Enabled = False

        SaveAgent.Text = "Save Agent"
        dbid.Text = ""
        TempPassword.Text = ""


        'remove the highlighted agent from the session
        Session.Remove("HighlightedAgentID")

        Session.Remove("RecordLockAgentID")

        ' The page index is reset to 0 both in session and on the grid, because the deleted row
        ' may have been the only one on a later page.
        Session.Remove("AgentsPageIndex")
        Session.Add("AgentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0


        Response.Redirect("Agents.aspx")

ErrorHandler:
        DeleteAgent.Text = "Delete Agent"
        Yes.Enabled = False
        No.Enabled = False
        DeleteAgent.Enabled = True
        NumFoundLabel.Text = "Unable to delete agent"
        NumFoundLabel.ForeColor = Color.White

    End Sub

    ''' <summary>
    ''' Cancels the delete confirmation. Yes and No are disabled again, and Delete is restored to
    ''' its normal text and enabled.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAgent.Text = "Delete Agent"
        Yes.Enabled = False
        No.Enabled = False
        DeleteAgent.Enabled = True
    End Sub

    ''' <summary>
    ''' Stores the new page in session as well as on the grid, then rebinds so the grid shows the
    ''' rows for that page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("AgentsPageIndex")

        Session.Add("AgentsPageIndex", DataGrid1.CurrentPageIndex)

        Call BindData()

    End Sub

    ''' <summary>
    ''' Handles a click on an AgentID button in the grid. DataKeys gives the agent's key, which is
    ''' kept as RecordLockAgentID. The row's position within the current page is kept as
    ''' HighlightedAgentID. The page index is saved too, and the redirect starts a fresh request, so
    ''' these session values are what carry the choice across it.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim strKey As String

        If e.CommandName = "AgentID_Click" Then
            strKey = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedAgentID")
            Session.Add("HighlightedAgentID", e.Item.ItemIndex)


            Session.Remove("RecordLockAgentID")
            Session.Add("RecordLockAgentID", strKey)

            Session.Remove("AgentsPageIndex")

            Session.Add("AgentsPageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("Agents.aspx")
        End If

    End Sub


    ''' <summary>
    ''' Fetches up to 99999 agents matching the session search criteria, sorted by AgentID. It
    ''' rebuilds the grid's six columns on every call and binds the first table. It then sets the
    ''' page and count labels.
    ''' </summary>
    Public Sub BindData()

        'if they are in tracing mode, don't trap errors
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim objDS As New DataSet
        Dim objBoundColumn1 As BoundColumn
        Dim objBoundColumn2 As BoundColumn
        Dim objBoundColumn3 As BoundColumn
        Dim objBoundColumn4 As BoundColumn
        Dim objBoundColumn5 As BoundColumn
        Dim objButtonColumn1 As ButtonColumn
        Dim objRowCount
        Dim intFirstRecord As Integer
        Dim intLastRecord As Integer


        ' With no criteria stored yet, the filter 1=1 is saved, which matches every agent.
        If IsNothing(Session("AgentSearchCriteria")) Then
            Session.Add("AgentSearchCriteria", "1=1")
        End If


        Dim obj As Object
        obj = CreateObject("BizClass.NET")
        objDS = obj.EAGet("Agents", "*", Session("AgentSearchCriteria"), 99999, "AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        objRowCount = objDS.Tables(0).Rows.Count

        ' Columns are cleared first so that repeated binds do not add duplicate columns. The
        ' button column's command name must match the AgentID_Click test in DataGrid1_Click.
        DataGrid1.Columns.Clear()

        objButtonColumn1 = New ButtonColumn
        objButtonColumn1.HeaderText = "AgentID"
        objButtonColumn1.DataTextField = "AgentID"
        objButtonColumn1.CommandName = "AgentID_Click"
        objButtonColumn1.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(objButtonColumn1)

        objBoundColumn2 = New BoundColumn
        objBoundColumn2.HeaderText = "Name"
        objBoundColumn2.DataField = "Name"
        DataGrid1.Columns.Add(objBoundColumn2)

        objBoundColumn5 = New BoundColumn
        objBoundColumn5.HeaderText = "EMailAddress"
        objBoundColumn5.DataField = "EMailAddress"
        DataGrid1.Columns.Add(objBoundColumn5)

        objBoundColumn1 = New BoundColumn
        objBoundColumn1.HeaderText = "PhoneNumber"
        objBoundColumn1.DataField = "PhoneNumber"
        DataGrid1.Columns.Add(objBoundColumn1)

        objBoundColumn3 = New BoundColumn
        objBoundColumn3.HeaderText = "Manager"
        objBoundColumn3.DataField = "Manager"
        DataGrid1.Columns.Add(objBoundColumn3)

        objBoundColumn4 = New BoundColumn
        objBoundColumn4.HeaderText = "Location"
        objBoundColumn4.DataField = "Location"
        DataGrid1.Columns.Add(objBoundColumn4)

        DataGrid1.DataSource = objDS.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            ' A search string starting with 1=2 matches no row on purpose, so the empty result
            ' shows no message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Agents found that meet this criteria"
                NumFoundLabel.ForeColor = Color.White
            End If

        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' Record numbers assume 20 rows per page. For example, page index 2 gives (3 × 20) −
            ' 19 = 41, and 15 rows on that page give 41-55. objRowCount is the total for all
            ' pages.
            intFirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            intLastRecord = intFirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & intFirstRecord & "-" & intLastRecord & " of " & objRowCount & " Agents Found"
            NumFoundLabel.ForeColor = Color.White
        End If

        objDS.Dispose()
        obj = Nothing
        Exit Sub

        'this comes back here if an error occured
ErrorHandler:
        DataGrid1.Visible = False
        PageLabel1.Visible = False
        NumFoundLabel.Text = "Unable to retrieve Agents"
        NumFoundLabel.ForeColor = Color.White


        Exit Sub

    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        'if they are in tracing mode, don't trap errors
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()

        Response.Redirect("Login.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Asks the back end for this agent's Status row. It returns True only when a row exists whose
    ''' Status is neither null nor "Logged Out". When trapping is on and an error occurs, the
    ''' function returns its default, False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        'if they are in tracing mode, don't trap errors
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim strAgentID As String
        Dim objBiz As Object
        Dim objRS As ADODB.Recordset

        strAgentID = Replace(Session("LoginID"), "'", "''")

        'Check to see if the backend thinks we are logged out
        '----------------------------------------------------
        objBiz = CreateObject("EasyAccess.biz")
        With objBiz
            ' Asks for at most one row, filtered on the escaped login ID.
            objRS = .EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If objRS.EOF _
        Then
            StillLoggedIn = False
        Else
            objRS.MoveFirst()

            If IsDBNull(objRS("Status").Value) Then
                StillLoggedIn = False
            ElseIf objRS("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If

        objRS.Close()

        objBiz = Nothing

        'this comes back here if an error occured
ErrorHandler:

    End Function


    ''' <summary>
    ''' Each of these navigation handlers only redirects. Some first set a session flag.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Only the OpenIncidentRedirect flag set here tells this redirect apart from LinkButton1's.
    ''' Both go to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Response.Redirect("Search.aspx")
    End Sub


    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes from session, so ConsolePage must already hold a page address when
        ' this runs.
        Response.Redirect(Session("ConsolePage"))
    End Sub


    ''' <summary>
    ''' Renders the AgentInformation report to a temporary PDF file and streams that file back as
    ''' the response. The file is deleted after it is sent, or in ErrorHandler on failure.
    ''' </summary>
    Private Sub PrintAgentInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintAgentInfo.Click


        'if they are in tracing mode, don't trap errors
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim myReportParameterFields As New CrystalDecisions.Shared.ParameterFields
        Dim myReportParameterField As New CrystalDecisions.Shared.ParameterField
        Dim myReportParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
        Dim myReportTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim myReportTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim myTableLogOnInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim myTableLogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim myDiskOptions As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim filePath As String
        Dim myReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim myExportOptions As CrystalDecisions.Shared.ExportOptions
        Dim strReportsURL As String

        myReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument


        ' A backslash is appended only when missing, so the report file name joins correctly
        ' whether or not ReportsURL ends in one.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            strReportsURL = Session("ReportsURL") & "\"
        Else
            strReportsURL = Session("ReportsURL")
        End If


        myReportDocument.Load(strReportsURL & "AgentInformation.rpt")


        ' Database log-on details are applied to each report table only when Version is MSSQL.
        ' Otherwise the connection stored in the report is used unchanged.
        If Session("Version") = "MSSQL" Then

            myConnectionInfo.Password = Session("ReportDBLoginIDPassword")
            myConnectionInfo.DatabaseName = Session("ReportDatabase")
            myConnectionInfo.ServerName = Session("ReportServerName")
            myConnectionInfo.UserID = Session("ReportDBLoginID")


            myReportTables = myReportDocument.Database.Tables

            For Each myReportTable In myReportTables

                myTableLogOnInfo = myReportTable.LogOnInfo
                myTableLogOnInfo.ConnectionInfo = myConnectionInfo
                myReportTable.ApplyLogOnInfo(myTableLogOnInfo)

            Next

        End If

        CrystalReportViewer1.DisplayGroupTree = False
        CrystalReportViewer1.DisplayToolbar = False

        'Export the Agent Information Report into PDF format

        filePath = Environ("Temp") & "\" & "CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

        ' The "N" format makes the GUID 32 digits with no hyphens, so each request writes its own
        ' uniquely named file in the Temp folder.
        myDiskOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions()

        myDiskOptions.DiskFileName = filePath

        myExportOptions = myReportDocument.ExportOptions

        With myExportOptions

            .DestinationOptions = myDiskOptions
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

        End With

        'this code fills the parameter with values to send to the report.
        myReportParameterField.ParameterFieldName = "ReportGroupName"
        myReportParameterDiscreteValue.Value = LoginID.Text
        myReportParameterField.CurrentValues.Add(myReportParameterDiscreteValue)
        myReportParameterFields.Add(myReportParameterField)


        ' The agent ID is taken from the LoginID text box, so it prints whichever agent the form
        ' currently shows.
        myReportDocument.SetParameterValue("ReportAgentID", myReportParameterDiscreteValue)

        myReportDocument.Export()
        myReportDocument.Close()
        myReportDocument.Dispose()
        myReportDocument = Nothing

        ' Buffered output is cleared so that only the PDF bytes reach the client, under the
        ' application/pdf content type.
        Response.Clear()

        Response.Buffer = True

        Response.ContentType = "application/pdf"

        Response.WriteFile(filePath)

        ' The content is flushed before the file is deleted, and SuppressContent keeps the page's
        ' own markup from being appended to the PDF.
        Response.Flush() : Response.SuppressContent = True

        System.IO.File.Delete(filePath)

        Response.End()

        'this comes back here if an error occured
ErrorHandler:
        ' Cleanup runs only for what exists: the document if it is still set, and the temporary
        ' file if it was written.
        If Not IsNothing(myReportDocument) Then
            myReportDocument.Close()
            myReportDocument.Dispose()
        End If
        If Not IsNothing(filePath) AndAlso System.IO.File.Exists(filePath) Then
            System.IO.File.Delete(filePath)
        End If
        NumFoundLabel.Text = "Unable to print agent information"
        NumFoundLabel.ForeColor = Color.White

        Exit Sub

    End Sub


    ''' <summary>
    ''' The typed password is copied into TempPassword. Yes_Click clears both fields.
    ''' </summary>
    Private Sub Password_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password.TextChanged
        TempPassword.Text = Password.Text

    End Sub


    Private Sub AdministratorConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click

        Response.Redirect("AdministratorConsole.aspx")

    End Sub



End Class
