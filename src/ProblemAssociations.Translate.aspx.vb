' Localizes the captions of the problem-associations page and handles its navigation and grid
' commands. Translate looks up each caption in application state under a key made of the session
' language and an English phrase. The handlers store page indexes, selected rows and record-lock
' ids in session before redirecting, so this page or the target page can restore that state.
' Navigation handlers call SaveDirtyData first so pending edits are kept. When session Tracing is
' "False", runtime errors jump to E_Prep and the handler exits silently; with any other value they
' are raised.
Imports System.Data.SqlClient

Partial Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds each key as the language, a space, then the phrase. For example, a session language
    ''' of "French" reads the entry "French Search". A key with no entry yields Nothing, which
    ''' leaves that control with no caption.
    ''' </summary>
    Private Sub Translate()
        Search.Text = Application(Session("Language") & " Search")
        ProblemButton.Text = Application(Session("Language") & " Problem")
        ImpactedAreasButton.Text = Application(Session("Language") & " Impacted Areas")
        WorkLog.Text = Application(Session("Language") & " Worklogs")
        Finances.Text = Application(Session("Language") & " Finances")
        Resolution.Text = Application(Session("Language") & " Resolution")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        MyChangeRequests.Text = Application(Session("Language") & " My Problem Requests")
        MyPendingApprovals.Text = Application(Session("Language") & " My Open Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        NewProblemRequest.Text = Application(Session("Language") & " New Problem Request")
        Logout.Text = Application(Session("Language") & " Logout")
        CurrentAssocationsLabel.Text = Application(Session("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application(Session("Language") & " Details")
        AssociationTypeLabel.Text = Application(Session("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application(Session("Language") & " Associated To")
        Label1.Text = Application(Session("Language") & " Item Description")
        StatusLabel.Text = Application(Session("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application(Session("Language") & " Description")
        Label2.Text = Application(Session("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application(Session("Language") & " Search Criteria")
        SearchCriteriaLabel.Text = Application(Session("Language") & " Search Criteria")
        ModuleLabel.Text = Application(Session("Language") & " Module")
        Label3.Text = Application(Session("Language") & " Select Criteria")
        Search.Text = Application(Session("Language") & " Search")
        ClearAssociation.Text = Application(Session("Language") & " Clear")
        AddAssociation.Text = Application(Session("Language") & " Add Association")
        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        SaveCriteria.Text = Application(Session("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        ' The delete-criteria confirmation buttons reuse the same Yes and No entries as the
        ' association confirmation buttons.
        DeleteCriteriaNo.Text = Application(Session("Language") & " No")
        DeleteCriteriaYes.Text = Application(Session("Language") & " Yes")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The error trap is armed only when Tracing is exactly "False", so a missing Tracing value
        ' lets errors surface.
        If Session("Tracing") = "False" Then
            On Error GoTo E_Prep
        End If
        ' Saves pending edits before the redirect leaves the page.
        SaveDirtyData()
        ' The console target is read from session, so each user can be sent to a different console
        ' page.
        Response.Redirect(Session("ConsolePage"))

' Shared landing point for trapped errors: the error is dropped with no message and the handler
' returns.
E_Prep:
        Exit Sub
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo E_Prep
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

E_Prep:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Keeps the new page index in session so the grid opens on the same page after a postback or
    ''' redirect.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo E_Prep
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The old key is removed before Add so that only one value is stored under it.
        Session.Remove("ProblemAssociationsPageIndex")
        Session.Add("ProblemAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
E_Prep:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Dispatches on CommandName. AssociationID_Click and Description_Click act on DataGrid1 rows,
    ''' and C1_Click acts on Datagrid2 rows.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo E_Prep
        End If


        ' Selecting an association saves the grid page, the id from cell 5 as the record to lock,
        ' the row index to highlight and the order from cell 7. It then reloads this page so the
        ' saved selection drives the display.
        If e.CommandName = "AssociationID_Click" Then
            Dim itmDataKey As String
            itmDataKey = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("ProblemAssociationsPageIndex")
            Session.Add("ProblemAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockProblemAssociationID")
            Session.Add("RecordLockProblemAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedProblemAssociationID")
            Session.Add("HighlightedProblemAssociationID", e.Item.ItemIndex)
            Session.Remove("ProblemAssociationOrder")
            Session.Add("ProblemAssociationOrder", e.Item.Cells(7).Text)
            Response.Redirect("ProblemAssociations.aspx")
        End If

        ' Keys are read from Datagrid2, so e.Item.ItemIndex is taken as a Datagrid2 row here.
        If e.CommandName = "C1_Click" Then
            Dim itmDataKey As String
            itmDataKey = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("ProblemAssociationsDatagrid2PageIndex")
            Session.Add("ProblemAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            ' Shows the chosen module in the association form by renaming the first dropdown item
            ' to the module selected in EAModule.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = itmDataKey
            AssociatedID.Text = Session("CurrentProblem")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            ' Marks the chosen row as selected and paints it gray on white so it stands out.
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            ' Without a stored summary, the description falls back to "Problem " plus the current
            ' problem id, for example "Problem 17".
            If Not IsNothing(Session("ProblemSummary")) Then
                PrimaryDescription.Text = Session("ProblemSummary")
            Else
                PrimaryDescription.Text = "Problem " & Session("CurrentProblem")
            End If
            ' Saves the highlighted row index in session; BindData2 is then called to rebind.
            Session.Remove("ProblemHighlightedModuleAssociationID")
            Session.Add("ProblemHighlightedModuleAssociationID", e.Item.ItemIndex)
            BindData2()

        End If


        ' The data key names the associated module, such as "Change", and cell 2 holds the
        ' associated record's id.
        If e.CommandName = "Description_Click" Then
            Dim itmDataKey As String
            Dim AssociatedID As String
            itmDataKey = DataGrid1.DataKeys(e.Item.ItemIndex)
            AssociatedID = e.Item.Cells(2).Text

            ' Clears the target module's unsaved data so the page opened next does not show stale
            ' edits. A key matching none of these checks skips clearing but is still redirected.
            If itmDataKey = "Incident" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearIncidentDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Problem" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearProblemDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "KnownError" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearKnownErrorDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Change" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearChangeDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Task" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearTaskDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Asset" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearAssetDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Component" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearComponentDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Software" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearSoftwareDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Requisition" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearRequisitionDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "PurchaseOrder" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearPurchaseOrderDirtyData()
                clsDirtyData = Nothing
            End If
            If itmDataKey = "Project" Then
                Dim clsDirtyData As New bizClass
                clsDirtyData.ClearProjectDirtyData()
                clsDirtyData = Nothing
            End If
            ' Drops this page's saved grid position before leaving for another module.
            Session.Remove("ProblemAssociationsPageIndex")
            ' Both lock keys are derived from the module name. For key "Change" and id 42,
            ' RecordLockChangeIDTryAndGetLock and RecordLockChangeID are both set to 42, and the
            ' user is sent to Change.aspx.
            Session.Remove("RecordLock" & itmDataKey & "IDTryAndGetLock")
            Session.Add("RecordLock" & itmDataKey & "IDTryAndGetLock", AssociatedID)
            Session.Remove("RecordLock" & itmDataKey & "ID")
            Session.Add("RecordLock" & itmDataKey & "ID", AssociatedID)
            Response.Redirect(itmDataKey & ".aspx")
        End If
E_Prep:
        Exit Sub
    End Sub

End Class
