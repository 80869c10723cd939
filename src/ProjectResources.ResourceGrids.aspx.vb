' Code-behind for a project's resources page, which shows three paged grids: project players,
' assets and steering committee members. Each BindData routine asks a business object for the
' ProjectResource rows of one resource type in the project held in Session("RecordLockProjectID").
' It copies that ADO recordset into a DataSet, rebuilds the grid's columns in code and binds them.
' Paging and row-click handlers keep the current page, the highlighted row and the selected key in
' session state, then rebind or reload this page. The remaining handlers redirect to other pages,
' most of them calling SaveDirtyData first.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.mail.SmtpMail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page
    'Start Protect Page Code
#Region "Protect Page Code"

    'End Protect Page Code
#End Region

    ''' <summary>
    ''' Runs when the user moves to another page of the project players grid. It stores the new page
    ''' index in session and clears the highlighted row, because that row index only has meaning on
    ''' the page where it was clicked, and then rebuilds the grid.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        'Reset the highlighted datarow and record lock (clean up)

        Session.Remove("ProjectResourcesPageProjectPlayersIndex")

        ' Storing the index lets a later request restore the grid to the same page.
        Session.Add("ProjectResourcesPageProjectPlayersIndex", DataGrid1.CurrentPageIndex)

        Session.Remove("HighlightedProjectPlayersAgentID")

        'Re-Bind the DataGrid
        BindData1()

    End Sub

    ''' <summary>
    ''' Same steps as the players grid handler, but for the asset grid and its own session keys.
    ''' </summary>
    Private Sub DataGrid2_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged

        Datagrid2.CurrentPageIndex = e.NewPageIndex

        'Reset the highlighted datarow and record lock (clean up)

        Session.Remove("ProjectResourcesPageAssetIndex")

        Session.Add("ProjectResourcesPageAssetIndex", Datagrid2.CurrentPageIndex)

        Session.Remove("HighlightedProjectResourceAssetID")

        'Re-Bind the DataGrid
        BindData2()

    End Sub

    ''' <summary>
    ''' Same steps as the players grid handler, but for the steering committee grid and its own
    ''' session keys.
    ''' </summary>
    Private Sub DataGrid3_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid3.PageIndexChanged

        Datagrid3.CurrentPageIndex = e.NewPageIndex

        'Reset the highlighted datarow and record lock (clean up)
        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")

        Session.Add("ProjectResourcesPageSteeringCommitteeIndex", Datagrid3.CurrentPageIndex)

        Session.Remove("HighlightedSteeringCommitteeAgentID")

        'Re-Bind the DataGrid
        BindData3()

    End Sub

    ''' <summary>
    ''' Handles clicks on the name buttons of all three grids. CommandName is one of the three
    ''' values set on the ButtonColumns in BindData1, BindData2 and BindData3, and it tells which
    ''' grid the click came from. Each branch stores the clicked row's index and its data key in
    ''' session, together with the grid's current page, and then reloads this page.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Error trapping is turned on only when Session("Tracing") is the string "False". In every
        ' other case, errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' Determine which row the click event is associated with.

        If e.CommandName = "ProjectPlayersAgentID_Click" Then

            ' ItemIndex is the row's position on the current grid page, so DataKeys returns the
            ' key of the row the user clicked.
            Dim Column0 As String = DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer))

            Session.Remove("HighlightedProjectPlayersAgentID")
            ' The index is relative to the page, e.g. the second row on any page is stored as 1.
            Session.Add("HighlightedProjectPlayersAgentID", e.Item.ItemIndex)

            Session.Remove("RecordLockProjectPlayersResourceID")
            ' The key string, rather than the row position, identifies which record was selected.
            Session.Add("RecordLockProjectPlayersResourceID", Column0)

            'Capture the current datagrid page that the user is working with...so the correct page is
            'displayed when the user clicks the back button

            Session.Remove("ProjectResourcesPageProjectPlayersIndex")
            Session.Add("ProjectResourcesPageProjectPlayersIndex", DataGrid1.CurrentPageIndex)

            ' A redirect ends the postback and loads the page again with the new session values in
            ' place.
            Response.Redirect("ProjectResources.aspx")

        ElseIf e.CommandName = "SteeringCommitteeAgentID_Click" Then

            Dim Column0 As String = Datagrid3.DataKeys(CType(e.Item.ItemIndex, Integer))

            Session.Remove("HighlightedSteeringCommitteeAgentID")
            Session.Add("HighlightedSteeringCommitteeAgentID", e.Item.ItemIndex)

            Session.Remove("RecordLockSteeringCommitteeResourceID")
            Session.Add("RecordLockSteeringCommitteeResourceID", Column0)

            'Capture the current datagrid page that the user is working with...so the correct page is
            'displayed when the user clicks the back button

            Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
            Session.Add("ProjectResourcesPageSteeringCommitteeIndex", Datagrid3.CurrentPageIndex)

            Response.Redirect("ProjectResources.aspx")

        ElseIf e.CommandName = "AssetResourceNameID_Click" Then

            ' For asset clicks, the key is read from Datagrid2 and the page index is stored under
            ' ProjectResourcesAssetIDIndex.
            Dim Column0 As String = Datagrid2.DataKeys(CType(e.Item.ItemIndex, Integer))

            Session.Remove("HighlightedProjectResourceAssetID")
            Session.Add("HighlightedProjectResourceAssetID", e.Item.ItemIndex)

            Session.Remove("RecordLockProjectResourceAssetID")
            Session.Add("RecordLockProjectResourceAssetID", Column0)

            Session.Remove("ProjectResourcesAssetIDIndex")
            Session.Add("ProjectResourcesAssetIDIndex", Datagrid2.CurrentPageIndex)

            Response.Redirect("ProjectResources.aspx")

        End If

' With trapping on, any error jumps here and the sub simply exits.
PROC_ERR:

    End Sub

    ''' <summary>
    ''' Fills the project players grid with rows of type 'Project Player' for the current project,
    ''' sorted by ResourceName.
    ''' </summary>
    Sub BindData1()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim Cmd As OleDbDataAdapter

        Dim dst As DataSet

        Dim boundcol1 As BoundColumn
        Dim boundcol2 As BoundColumn
        Dim boundcol4 As BoundColumn

        Dim Col1 As ButtonColumn

        Dim objSearch As Object
        Dim rsSearch As New ADODB.Recordset

        ' Creates the business object through late-bound COM. EAGet receives the table, the field
        ' list, a where clause built from the session project ID, the sort order and the caller's
        ' login type, login ID and session ID.
        objSearch = CreateObject("EasyAccess.biz")

        rsSearch = objSearch.EAGet("ProjectResource", "ResourceName, Role, ProjectResourceID, " _
            & "ResourceStatus", "ProjectID = " & Session("RecordLockProjectID") & " and ProjectResource.ResourceType = 'Project Player' ", 9999, "ResourceName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim intIncidentCount As Integer

        ' The record count is read before the recordset is copied. The Fill below uses the
        ' OleDbDataAdapter overload that copies an ADO Recordset into a DataTable named "Results",
        ' and that table becomes dst.Tables(0).
        intIncidentCount = rsSearch.RecordCount

        'Create Instance of Connection and Command Object
        Cmd = New OleDbDataAdapter

        'Create Instance of DataSet
        dst = New DataSet

        'Fill the DataSet.
        Cmd.Fill(dst, rsSearch, "Results")

        ' The columns are built in code on each bind, so they are cleared first. Otherwise every
        ' rebind would add a second copy of each column.
        DataGrid1.Columns.Clear()

        boundcol1 = New BoundColumn()
        ' Header texts come from application state, keyed by the session language followed by the
        ' English label. For example, language "English" looks up "English ID".
        boundcol1.HeaderText = Application(Session("Language") & " ID")
        boundcol1.DataField = "ProjectResourceID"
        ' The ID column is bound but hidden.
        boundcol1.Visible = False
        DataGrid1.Columns.Add(boundcol1)

        Col1 = New ButtonColumn()

        Col1.HeaderText = Application(Session("Language") & " AgentID")
        Col1.DataTextField = "ResourceName"
        ' This name must match the first branch of DataGrid1_Click, or clicks on this column go
        ' unhandled.
        Col1.CommandName = "ProjectPlayersAgentID_Click"
        Col1.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(Col1)

        boundcol2 = New BoundColumn()
        boundcol2.HeaderText = Application(Session("Language") & " Status")
        boundcol2.DataField = "ResourceStatus"
        DataGrid1.Columns.Add(boundcol2)

        boundcol4 = New BoundColumn()
        boundcol4.HeaderText = Application(Session("Language") & " Role")
        boundcol4.DataField = "Role"
        DataGrid1.Columns.Add(boundcol4)

        'This controls the initial datagrid page
        If intIncidentCount < 5 Then
            ' When fewer than five rows come back, every row fits on page 0. Resetting the index
            ' here stops a page number stored from an earlier, longer list from pointing past the
            ' only page.
            DataGrid1.CurrentPageIndex = 0
        End If

        'Bind the result to the datagrid.
        DataGrid1.DataSource = dst.Tables(0)

        ' Binding uses whatever CurrentPageIndex is set at this point. That may be an index set by
        ' the paging handler.
        DataGrid1.DataBind()

        ' When the project has no players, the grid is hidden and the "currently none" label is
        ' shown instead.
        If DataGrid1.Items.Count = 0 Then
            DataGrid1.Visible = False
            CurrentlyNoProjectPlayersLabel.Visible = True
        Else
            DataGrid1.Visible = True
            CurrentlyNoProjectPlayersLabel.Visible = False

            ' These figures assume five rows per page. For example, page index 2 gives start
            ' record (3*5)-4 = 11, and with 5 items shown the end record is 15.
            Dim intStartRecord1 As Integer = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            Dim intEndRecord1 As Integer = intStartRecord1 + DataGrid1.Items.Count - 1
        End If

PROC_ERR:
        ' This code runs both after an error jump and on normal completion, because execution
        ' falls through the label. It releases the adapter and closes the recordset if it is still
        ' open.
        If Not Cmd Is Nothing Then Cmd.Dispose()
        If Not rsSearch Is Nothing AndAlso rsSearch.State <> ADODB.ObjectStateEnum.adStateClosed Then rsSearch.Close()

        objSearch = Nothing

    End Sub

    ''' <summary>
    ''' Fills the asset grid with rows of type 'Asset' for the current project. It builds only the
    ''' hidden ID column, the name button and the status column, because no Role field is requested.
    ''' </summary>
    Sub BindData2()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim Cmd As OleDbDataAdapter

        Dim dst As DataSet

        Dim boundcol1 As BoundColumn

        Dim boundcol2 As BoundColumn

        Dim Col1 As ButtonColumn

        Dim objSearch As Object
        Dim rsSearch As New ADODB.Recordset

        objSearch = CreateObject("EasyAccess.biz")

        ' Asset rows are sorted by name.
        rsSearch = objSearch.EAGet("ProjectResource", "ResourceName, ResourceStatus, ProjectResourceID", _
                                   "ProjectID = " & Session("RecordLockProjectID") & " And ResourceType = 'Asset'", 9999, "ResourceName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim intIncidentCount As Integer

        intIncidentCount = rsSearch.RecordCount

        'Create Instance of Connection and Command Object
        Cmd = New OleDbDataAdapter

        'Create Instance of DataSet
        dst = New DataSet

        'Fill the DataSet.
        Cmd.Fill(dst, rsSearch, "Results")

        ' As in BindData1, the columns are cleared so that repeated binds don't stack duplicate
        ' columns.
        Datagrid2.Columns.Clear()

        boundcol1 = New BoundColumn()
        boundcol1.HeaderText = Application(Session("Language") & " ID")
        boundcol1.DataField = "ProjectResourceID"
        boundcol1.Visible = False
        Datagrid2.Columns.Add(boundcol1)

        Col1 = New ButtonColumn()
        Col1.HeaderText = Application(Session("Language") & " Asset Name")
        Col1.DataTextField = "ResourceName"
        Col1.CommandName = "AssetResourceNameID_Click"
        Col1.ItemStyle.ForeColor = Drawing.Color.Blue
        Datagrid2.Columns.Add(Col1)

        boundcol2 = New BoundColumn()
        boundcol2.HeaderText = Application(Session("Language") & " Status")
        boundcol2.DataField = "ResourceStatus"
        Datagrid2.Columns.Add(boundcol2)

        'This controls the initial datagrid page
        If intIncidentCount < 5 Then
            Datagrid2.CurrentPageIndex = 0
        End If

        'Bind the result to the datagrid.
        Datagrid2.DataSource = dst.Tables(0)

        ' The same paging rule applies here: with fewer than five assets, the page index is forced
        ' to 0 before binding.
        Datagrid2.DataBind()

        If Datagrid2.Items.Count = 0 Then
            Datagrid2.Visible = False
            CurrentlyNoProjectAssetsLabel.Visible = True
        Else
            Datagrid2.Visible = True
            CurrentlyNoProjectAssetsLabel.Visible = False

            Dim intStartRecord2 As Integer = ((Datagrid2.CurrentPageIndex + 1) * 5) - 4
            Dim intEndRecord2 As Integer = intStartRecord2 + Datagrid2.Items.Count - 1
        End If

        Cmd.Dispose()

        objSearch = Nothing

' Here the adapter is disposed and the object released before the label, so only the success path
' runs those steps.
PROC_ERR:

    End Sub

    ''' <summary>
    ''' Fills the steering committee grid with rows of type 'Steering Committee'. It uses the same
    ''' column layout as the players grid, but its button raises SteeringCommitteeAgentID_Click.
    ''' </summary>
    Sub BindData3()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim Cmd As OleDbDataAdapter

        Dim dst As DataSet

        Dim boundcol1 As BoundColumn
        Dim boundcol2 As BoundColumn
        Dim boundcol4 As BoundColumn
        Dim Col1 As ButtonColumn

        Dim objSearch As Object
        Dim rsSearch As New ADODB.Recordset

        objSearch = CreateObject("EasyAccess.biz")

        rsSearch = objSearch.EAGet("ProjectResource", "ResourceName, Role, ProjectResourceID, " _
         & "ResourceStatus", "ProjectID = " & Session("RecordLockProjectID") & " and ResourceType = 'Steering Committee' ", 9999, "ResourceName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim intIncidentCount As Integer

        intIncidentCount = rsSearch.RecordCount

        'Create Instance of Connection and Command Object
        Cmd = New OleDbDataAdapter

        'Create Instance of DataSet
        dst = New DataSet

        'Fill the DataSet.
        Cmd.Fill(dst, rsSearch, "Results")

        Datagrid3.Columns.Clear()

        boundcol1 = New BoundColumn()
        boundcol1.HeaderText = Application(Session("Language") & " ID")
        boundcol1.DataField = "ProjectResourceID"
        boundcol1.Visible = False
        Datagrid3.Columns.Add(boundcol1)

        Col1 = New ButtonColumn()

        Col1.HeaderText = Application(Session("Language") & " AgentID")
        Col1.DataTextField = "ResourceName"
        Col1.CommandName = "SteeringCommitteeAgentID_Click"
        Col1.ItemStyle.ForeColor = Drawing.Color.Blue
        Datagrid3.Columns.Add(Col1)

        boundcol2 = New BoundColumn()
        boundcol2.HeaderText = Application(Session("Language") & " Status")
        boundcol2.DataField = "ResourceStatus"
        Datagrid3.Columns.Add(boundcol2)

        boundcol4 = New BoundColumn()
        boundcol4.HeaderText = Application(Session("Language") & " Role")
        boundcol4.DataField = "Role"
        Datagrid3.Columns.Add(boundcol4)

        'This controls the initial datagrid page
        If intIncidentCount < 5 Then
            Datagrid3.CurrentPageIndex = 0
        End If

        'Bind the result to the datagrid.
        Datagrid3.DataSource = dst.Tables(0)
        ' With no rows, the grid is hidden and CurrentlyNoSteeringCommitteeMembersLabel is shown.
        Datagrid3.DataBind()

        If Datagrid3.Items.Count = 0 Then
            Datagrid3.Visible = False
            CurrentlyNoSteeringCommitteeMembersLabel.Visible = True
        Else
            Datagrid3.Visible = True
            CurrentlyNoSteeringCommitteeMembersLabel.Visible = False

            Dim intStartRecord3 As Integer = ((Datagrid3.CurrentPageIndex + 1) * 5) - 4
            Dim intEndRecord3 As Integer = intStartRecord3 + Datagrid3.Items.Count - 1
        End If

        ' Cleanup happens only when the routine reaches this point without an error jump.
        Cmd.Dispose()

        objSearch = Nothing


PROC_ERR:

    End Sub

    ''' <summary>
    ''' Ends the session and sends the user back to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Abandoning the session discards every session key this page relies on, including the
        ' selected project.
        Session.Abandon()
        Response.Redirect("Login.aspx")

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Returns the server time as reported by the business object.
    ''' </summary>
    Public Function GetServerTime() As Date

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim objSecurity As Object

        objSecurity = CreateObject("EasyAccess.biz")

        ' Assigning to the function name sets the return value. If an error is trapped before this
        ' line, the function returns the default Date value.
        GetServerTime = objSecurity.GetServerTime()

        objSecurity = Nothing

PROC_ERR:

    End Function

    ''' <summary>
    ''' Calls SaveDirtyData before leaving, then redirects to the console page whose address is
    ''' stored in Session("ConsolePage").
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        SaveDirtyData()

        ' The target page is read from session, so it can differ between users.
        Response.Redirect(CType(Session("ConsolePage"), String))

    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click

        SaveDirtyData()

        Response.Redirect("ProjectAssociations.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        'Check permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' When permission is refused, a client-side VBScript MsgBox is written into the
            ' ErrorMessage label and no redirect happens. The message text is localised the same
            ' way as the grid headers.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Session.Remove("StartNewIncident")
        ' Sets a session flag for Incident.aspx to read after the redirect.
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        'Check permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Both flags are set before the redirect to Search.aspx, and each value is the string
        ' "True" or "False".
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        Response.Redirect("Search.aspx")

    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")

        ' Removes any stored page index for the project search grid before the redirect.
        Session.Remove("ProjectSearchDatagridPage")

        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")

    End Sub

    ''' <summary>
    ''' Saves dirty data first, then opens the project search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        SaveDirtyData()

        Response.Redirect("ProjectSearch.aspx")

    End Sub

End Class
