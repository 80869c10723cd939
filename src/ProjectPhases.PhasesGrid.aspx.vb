' Shows a project's phases in a paged grid and handles the page's navigation links. BindData asks
' the late-bound "EasyAccess.biz" object for the phase rows of the project whose ID is held in
' session. It copies the ADODB recordset into a DataSet, rebuilds the grid columns in code, binds
' them and then sets the page and count labels. Most navigation handlers first call SaveDirtyData,
' which copies the phase edit fields into session, and then redirect. When Session("Tracing") is
' "False", a run-time error in any routine jumps to its ErrorHandler label and the routine ends
' without a message.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports ADODB
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing
Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page

    Public Sub BindData()
        ' Only the exact string "False" turns on the jump to ErrorHandler. An error then leaves
        ' the grid and labels as they were, and the disposal at the end is skipped. Any other
        ' value lets errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim MyRecordset As New ADODB.Recordset
        Dim MydataAdapter As OleDbDataAdapter
        Dim MydataSet As DataSet
        Dim Mybiz As Object
        Dim RecordCount, DataGridMin, DataGridMax As Integer
        Dim column1 As BoundColumn
        Dim column2 As BoundColumn
        Dim column6 As BoundColumn
        Dim Button As ButtonColumn
        Dim HyperButton1 As ButtonColumn

        Mybiz = CreateObject("EasyAccess.biz")
        ' The filter is built by joining "ProjectID = " and the session project ID into one
        ' string. Rows come back ordered by Sequence, ascending, and the login type, login ID and
        ' session ID are passed along with the request.
        MyRecordset = Mybiz.EAGet("ProjectPhase", "*", "ProjectID = " & Session("RecordLockProjectID"), 9999, "Sequence Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The count is read from the recordset before the fill. It gives the total in the "Of"
        ' label and drives the page reset below.
        RecordCount = MyRecordset.RecordCount
        MyDataAdapter = New OleDbDataAdapter
        MyDataSet = New DataSet
        ' This Fill overload reads the ADODB recordset into a table named "Results". The DataSet
        ' is new, so Tables(0) used below is that table.
        MyDataAdapter.Fill(MyDataSet, MyRecordset, "Results")

        ' The columns are added in code on every call, so clearing them first stops each rebind
        ' from stacking a duplicate set.
        DataGrid1.Columns.Clear()
        Button = New ButtonColumn
        ' Each header is an Application lookup keyed by the session language plus a fixed phrase.
        ' For example, Language "English" reads the item "English Phase Name".
        Button.HeaderText = Application.Item(Session("Language") & " Phase Name")
        Button.DataTextField = "PhaseName"
        ' An ItemCommand handler on the grid can tell which button column was clicked by its
        ' CommandName.
        Button.CommandName = "PhaseName_Click"
        Button.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(Button)

        HyperButton1 = New ButtonColumn
        HyperButton1.HeaderText = Application.Item(Session("Language") & " ID")
        HyperButton1.DataTextField = "ProjectPhaseID"
        HyperButton1.CommandName = "ProjectPhaseID_Click"
        HyperButton1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        ' The column is hidden but still bound, so each row still carries its ProjectPhaseID in
        ' the grid.
        HyperButton1.Visible = False
        DataGrid1.Columns.Add(HyperButton1)

        column6 = New BoundColumn
        column6.HeaderText = Application.Item(Session("Language") & " Sequence")
        column6.DataField = "Sequence"
        DataGrid1.Columns.Add(column6)

        column1 = New BoundColumn
        column1.HeaderText = Application.Item(Session("Language") & " Proposed Start Date")
        column1.DataField = "ProposedStart"
        ' Dates are shown as two-digit month, day and year. A null date shows an empty cell.
        column1.DataFormatString = "{0:MM/dd/yy}"
        DataGrid1.Columns.Add(column1)

        column2 = New BoundColumn
        column2.HeaderText = Application.Item(Session("Language") & " Proposed End Date")
        column2.DataField = "ProposedEnd"
        column2.DataFormatString = "{0:MM/dd/yy}"
        DataGrid1.Columns.Add(column2)

        ' This assumes 20 rows per page. If the current page would start past the last record, the
        ' grid goes back to page 0. With 20 records on page index 1, 20 <= 20, so it resets. With
        ' 21 records the page stays and shows record 21. With no records, 0 <= 0 also resets.
        If RecordCount <= DataGrid1.CurrentPageIndex * 20 Then DataGrid1.CurrentPageIndex = 0

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()

        ' No rows on the current page means no phases at all, because the reset above moved any
        ' page past the end back to page 0.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = False
            ' When the stored search criteria starts with "1=2", the label is left blank and
            ' hidden. Otherwise the "not found" text is shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Phases were found that meet this criteria")
                NumFoundLabel.Visible = True
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' The page index is 0-based, so 1 is added for display, as in "Viewing Page 2 Of 3".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            NumFoundLabel.Visible = True
            ' The shown range also assumes 20 rows per page. Page index 1 with 7 rows gives a
            ' start of (1+1)*20-19 = 21 and an end of 21+7-1 = 27, shown as "Displaying 21-27 Of
            ' 27".
            DataGridMin = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            DataGridMax = DataGridMin + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & DataGridMin & "-" & DataGridMax & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        MyDataAdapter.Dispose()
        Mybiz = Nothing
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Logout discards the whole session, so unlike the other links it does not call SaveDirtyData
    ''' first.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Returns the time reported by the business object. If an error jumps to ErrorHandler, the
    ''' result is never assigned and the function returns the default DateTime value.
    ''' </summary>
    Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim MyBiz As Object
        MyBiz = CreateObject("EasyAccess.biz")
        GetServerTime = MyBiz.GetServerTime
        MyBiz = Nothing
ErrorHandler:
    End Function
    ''' <summary>
    ''' The return target is read from the session key ConsolePage, not fixed in code.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
ErrorHandler:
    End Sub
    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProjectAssociations.aspx")
ErrorHandler:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' SaveDirtyData runs before the permission check, so the phase fields are stored even when
    ''' access is refused. Single quotes in the login ID are doubled before it is passed to
    ''' CheckPermissions.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' On refusal, a client-side VBScript MsgBox built from the localized text and the
            ' session title is written into ErrorMessage. The user stays on this page.
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">" & "MsgBox " & " " & """ " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " " & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Remove followed by Add replaces any earlier value. Incident.aspx is reached with
        ' StartNewIncident set to "True".
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' This uses the same permission check and refusal message as LinkButton3, but it goes to
    ''' Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=" & """" & "vbscript" & """" & ">" & "MsgBox " & " " & """ " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " " & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Two flags are set before the search page loads: Priority1Redirect is "True" and
        ' OpenIncidentRedirect is "False".
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
ErrorHandler:
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        ' OpenProjectRedirect is set to "True", and the stored ProjectSearchDatagridPage key is
        ' removed before going to the project search.
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
ErrorHandler:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Goes to the same page as LinkButton2 but sets no session flags and keeps the stored
    ''' ProjectSearchDatagridPage key.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProjectSearch.aspx")
ErrorHandler:
    End Sub
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        ' Each knowledgebase tier key is always removed but is added back only when the matching
        ' incident value exists. This way a tier from an earlier search does not carry over.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        ' KBIncidentSearch "True" is set on every path through this handler before the redirect.
        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")
        Response.Redirect("KnowledgebaseSearch.aspx")
ErrorHandler:
    End Sub
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Project.aspx")
ErrorHandler:
    End Sub
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProjectResources.aspx")
ErrorHandler:
    End Sub
    Private Sub Financing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Financing.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProjectItems.aspx")
ErrorHandler:
    End Sub
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("ProjectAttachments.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Copies each phase edit field whose Text is not Nothing into a session key made of
    ''' "ProjectPhase" plus the field name. If an error jumps to ErrorHandler partway through, the
    ''' later fields are not saved.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Not IsNothing(DBID.Text) Then
            Session.Remove("ProjectPhaseDBID")
            Session.Add("ProjectPhaseDBID", DBID.Text)
        End If
        If Not IsNothing(Name.Text) Then
            Session.Remove("ProjectPhaseName")
            Session.Add("ProjectPhaseName", Name.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("ProjectPhaseDescription")
            Session.Add("ProjectPhaseDescription", Description.Text)
        End If
        If Not IsNothing(Sequence.Text) Then
            Session.Remove("ProjectPhaseSequence")
            Session.Add("ProjectPhaseSequence", Sequence.Text)
        End If
        If Not IsNothing(Duration.Text) Then
            Session.Remove("ProjectPhaseDuration")
            Session.Add("ProjectPhaseDuration", Duration.Text)
        End If
        If Not IsNothing(ProjectedCost.Text) Then
            Session.Remove("ProjectPhaseProjectedCost")
            Session.Add("ProjectPhaseProjectedCost", ProjectedCost.Text)
        End If
        If Not IsNothing(CurrentCost.Text) Then
            Session.Remove("ProjectPhaseCurrentCost")
            Session.Add("ProjectPhaseCurrentCost", CurrentCost.Text)
        End If
        If Not IsNothing(ActualCost.Text) Then
            Session.Remove("ProjectPhaseActualCost")
            Session.Add("ProjectPhaseActualCost", ActualCost.Text)
        End If
        If Not IsNothing(PercentageCompleted.Text) Then
            Session.Remove("ProjectPhasePercentageCompleted")
            Session.Add("ProjectPhasePercentageCompleted", PercentageCompleted.Text)
        End If
        If Not IsNothing(ProposedStart.Text) Then
            Session.Remove("ProjectPhaseProposedStart")
            Session.Add("ProjectPhaseProposedStart", ProposedStart.Text)
        End If
        If Not IsNothing(ActualStart.Text) Then
            Session.Remove("ProjectPhaseActualStart")
            Session.Add("ProjectPhaseActualStart", ActualStart.Text)
        End If
        If Not IsNothing(ProposedEnd.Text) Then
            Session.Remove("ProjectPhaseProposedEnd")
            Session.Add("ProjectPhaseProposedEnd", ProposedEnd.Text)
        End If
        If Not IsNothing(ActualEnd.Text) Then
            Session.Remove("ProjectPhaseActualEnd")
            Session.Add("ProjectPhaseActualEnd", ActualEnd.Text)
        End If
        If Not IsNothing(Deadline.Text) Then
            Session.Remove("ProjectPhaseDeadline")
            Session.Add("ProjectPhaseDeadline", Deadline.Text)
        End If
        If Not IsNothing(Tier1.Text) Then
            Session.Remove("ProjectPhaseTier1")
            Session.Add("ProjectPhaseTier1", Tier1.Text)
        End If
        If Not IsNothing(Tier2.Text) Then
            Session.Remove("ProjectPhaseTier2")
            Session.Add("ProjectPhaseTier2", Tier2.Text)
        End If
        If Not IsNothing(Tier3.Text) Then
            Session.Remove("ProjectPhaseTier3")
            Session.Add("ProjectPhaseTier3", Tier3.Text)
        End If
        If Not IsNothing(Tier4.Text) Then
            Session.Remove("ProjectPhaseTier4")
            Session.Add("ProjectPhaseTier4", Tier4.Text)
        End If
        If Not IsNothing(ProjectPhaseCategorizationID.Text) Then
            Session.Remove("ProjectPhaseCategorizationID")
            Session.Add("ProjectPhaseCategorizationID", ProjectPhaseCategorizationID.Text)
        End If
        If Not IsNothing(Comments.Text) Then
            Session.Remove("ProjectPhaseComments")
            Session.Add("ProjectPhaseComments", Comments.Text)
        End If
        ' Status is saved only when an item is selected, and it stores that item's display text
        ' rather than its value.
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ProjectPhaseStatus")
            Session.Add("ProjectPhaseStatus", Status.SelectedItem.Text)
        End If
ErrorHandler:
    End Sub
End Class
