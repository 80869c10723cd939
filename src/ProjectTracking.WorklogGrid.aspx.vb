' Shows the work log of the project whose ID is in session as a paged grid of date, agent, phase,
' item, hours, rate and cost, and sends the page's links on to other project and incident pages.
' BindData builds a query joining work log rows to project resources, fetches it through an
' EasyAccess.biz object, copies the recordset into a DataSet and rebuilds the grid columns before
' binding. Paging saves the new page index in session and rebinds. The incident links first call
' CheckPermissions, which uses the same object, and show a message box script when it returns
' False.
Imports System.Web.UI.WebControls

Partial Class ProjectTracking
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Asks the EasyAccess.biz object whether the agent may use a module, passing along the login
    ''' type, login ID and session ID; for LDAP logins the login type itself is sent as the agent
    ''' ID.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Unless tracing is on, any error jumps to Finish before a value is assigned, so the
        ' function returns False and access is denied.
        If Session("Tracing") = "False" Then
            On Error GoTo Finish
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim ObjectCheckPermissions
        ObjectCheckPermissions = CreateObject("EasyAccess.biz")
        CheckPermissions = ObjectCheckPermissions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ObjectCheckPermissions = Nothing
Finish:
    End Function

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Single quotes in the login ID are doubled before it is passed on, e.g. O'Neil becomes
        ' O''Neil.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            Session.Remove("StartNewIncident")
            Session.Add("StartNewIncident", "True")
            ' Redirect ends the current response, so the flag has to be set before this call.
            Response.Redirect("Incident.aspx")
        Else
            ' Message text is looked up in Application state under the session language followed
            ' by the English phrase, then wrapped in a client-side MsgBox script with the
            ' session's title.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ' Both flags are reset in session so that Search.aspx is reached with
            ' Priority1Redirect True and OpenIncidentRedirect False.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "True")
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
            Response.Redirect("Search.aspx")
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        ' Removing the stored grid page makes ProjectSearch.aspx start without a saved page index.
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        Response.Redirect("ProjectResources.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        Response.Redirect("ProjectPhases.aspx")
    End Sub

    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        Response.Redirect("ProjectAttachments.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' A DataGrid only shows the new page after it is bound again, so the index is also kept in
        ' session and BindData is called.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProjectTrackingPageIndex")
        Session.Add("ProjectTrackingPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' Matches the CommandName given to the date button column in BindData, so only clicks on a
        ' date reach this branch.
        If e.CommandName = "WorkLogDate_Click" Then
            Dim strID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
        End If
    End Sub
    Sub BindData()
        ' Unless tracing is on, any error skips the rest and leaves the grid as it was.
        If Session("Tracing") = "False" Then
            On Error GoTo Finish
        End If
        Dim TotalCost As Long
        Dim oRs As New ADODB.Recordset
        ' With no project in session there is nothing to show, so the grid is not bound.
        If Session("RecordLockProjectID") Is Nothing Then
            Exit Sub
        End If
        ' Val keeps only the leading number, e.g. "42abc" becomes "42" and text with no leading
        ' digits becomes "0", so only digits reach the query.
        Dim ProjectID As String = CStr(Val(Session("RecordLockProjectID")))
        ' The criteria go past a plain filter: they close the overtime-rate select with its own
        ' Group by and append a union select of standard-rate rows. In a SQL union the column
        ' names come from the first select, so both kinds of row appear under OvertimeRate and
        ' TotalCost.
        Dim Criteria As String = " ProjectWorkLog.ProjectID = " & ProjectID & " and ProjectResource.ProjectID = " & ProjectID & "  and ProjectWorkLog.Agent = ProjectResource.ResourceName and ProjectWorkLog.Rate = 'Overtime Rate' Group by ProjectWorkLog.WorkLogDate, ProjectResource.OvertimeRate, ProjectWorkLog.HoursWorked, ProjectWorkLog.Agent, ProjectWorkLog.Rate, ProjectWorkLog.Tier2, ProjectWorkLog.Tier3 union "
        Criteria = Criteria & " select ProjectWorkLog.WorkLogDate, ProjectWorkLog.Agent, ProjectWorkLog.HoursWorked, ProjectWorkLog.Rate, ProjectWorkLog.Tier2, ProjectWorkLog.Tier3, ProjectResource.StandardRate, cast(ProjectWorkLog.HoursWorked * ProjectResource.StandardRate as Decimal(10,2)) as TotalCost from ProjectWorkLog, ProjectResource "
        Criteria = Criteria & " where(ProjectWorkLog.ProjectID = " & ProjectID & " And ProjectResource.ProjectID = " & ProjectID & ") and ProjectWorkLog.Agent = ProjectResource.ResourceName and ProjectWorkLog.Rate = 'Standard Rate' Group by ProjectWorkLog.WorkLogDate, ProjectResource.StandardRate, ProjectWorkLog.HoursWorked, ProjectWorkLog.Agent, ProjectWorkLog.Rate, ProjectWorkLog.Tier2, ProjectWorkLog.Tier3"
        Dim ObjectSearch
        ObjectSearch = CreateObject("EasyAccess.biz")
        ' Receives the table list, the overtime-rate select list, the criteria, 999999 and the
        ' date sort, together with the same login values that CheckPermissions sends.
        oRs = ObjectSearch.EAGet(" ProjectWorkLog, ProjectResource", "ProjectWorkLog.WorkLogDate, ProjectWorkLog.Agent, ProjectWorkLog.HoursWorked, ProjectWorkLog.Rate, ProjectWorkLog.Tier2, ProjectWorkLog.Tier3, ProjectResource.OvertimeRate, cast(ProjectWorkLog.HoursWorked * ProjectResource.OvertimeRate as Decimal(10,2)) as TotalCost", Criteria, 999999, "WorkLogDate Asc ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim NumFound

        NumFound = oRs.RecordCount
        If NumFound > 0 Then
            oRs.MoveFirst()
            ' Adds up the non-null TotalCost values of every row; null costs are skipped.
            Do While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("TotalCost").Value) Then
                    TotalCost = TotalCost + oRs.Fields("TotalCost").Value
                End If
                oRs.MoveNext()
            Loop
            ' Goes back to the first row so that the Fill below starts from the beginning of the
            ' recordset instead of its end.
            oRs.MoveFirst()
        End If
        'create data set object ds to hold data results
        Dim myDataAdapter As New OleDb.OleDbDataAdapter
        Dim ds As New DataSet

        myDataAdapter.Fill(ds, CType(oRs, ADODB.Recordset), "Results")
        ' Columns are rebuilt on every bind, so paging postbacks don't stack duplicate columns.
        DataGrid1.Columns.Clear()
        Dim NavItemDate As New ButtonColumn
        NavItemDate.HeaderText = Application.Item(Session("Language") & " Date")
        NavItemDate.DataTextField = "WorkLogDate"
        NavItemDate.CommandName = "WorkLogDate_Click"
        NavItemDate.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(NavItemDate)

        Dim NavItemAgent As New BoundColumn
        NavItemAgent.HeaderText = Application.Item(Session("Language") & " Agent")
        NavItemAgent.DataField = "Agent"
        DataGrid1.Columns.Add(NavItemAgent)

        Dim NavItemPhase As New BoundColumn
        NavItemPhase.HeaderText = Application.Item(Session("Language") & " Phase")
        NavItemPhase.DataField = "Tier2"
        DataGrid1.Columns.Add(NavItemPhase)

        Dim NavItemItem As New BoundColumn
        NavItemItem.HeaderText = Application.Item(Session("Language") & " Item")
        NavItemItem.DataField = "Tier3"
        DataGrid1.Columns.Add(NavItemItem)

        Dim NavItemHours As New BoundColumn
        NavItemHours.HeaderText = Application.Item(Session("Language") & " Hours")
        NavItemHours.DataField = "HoursWorked"
        DataGrid1.Columns.Add(NavItemHours)

        Dim NavItemRate As New BoundColumn
        NavItemRate.HeaderText = Application.Item(Session("Language") & " Rate")
        ' Bound to OvertimeRate because of the union naming, so this column holds the standard
        ' rate on standard-rate rows.
        NavItemRate.DataField = "OvertimeRate"
        DataGrid1.Columns.Add(NavItemRate)

        Dim NavItemTotal As New BoundColumn
        NavItemTotal.HeaderText = Application.Item(Session("Language") & " Total Cost")
        NavItemTotal.DataField = "TotalCost"
        DataGrid1.Columns.Add(NavItemTotal)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides both the grid and the page label.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the saved search criteria begin with "1=2", the count label is left blank and
            ' no "no worklogs" message is shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                'Add Language Support March 16, 2007
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Worklogs for Project") & " " & Session("RecordLockProjectID")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else
            'Add Language Support, March 16, 2007
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            Dim I, J As Integer
            J = CInt((DataGrid1.CurrentPageIndex + 1) * 10 - 9)
            I = CInt(J + DataGrid1.Items.Count - 1)
            'Add language support March 16, 2007
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & J & "-" & I & " " & Application.Item(Session("Language") & " Of") & " " & NumFound
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        ' Disposes the adapter and drops the reference to the COM object; an error earlier in the
        ' method jumps past this step.
        myDataAdapter.Dispose()
        ObjectSearch = Nothing
Finish:
    End Sub
    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    ''' <summary>
    ''' Like the other navigation handlers, this one just redirects and leaves session state
    ''' unchanged.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
