' Handles the knowledgebase associations page's captions, navigation and grid commands, carrying
' state across postbacks and redirects through Session. Translate fills control captions from
' Application entries keyed by the user's language. The navigation handlers call SaveDirtyData
' before redirecting, except Logout. DataGrid1_Click branches on the command name: it records the
' chosen association and reloads this page, copies a search-result row into the association fields
' and rebinds with BindData2, or clears a module's pending data and opens that module's page. Grid
' page indexes kept in Session let a grid reopen on the same page after a redirect.
Imports System.Web.UI.WebControls

Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is looked up as the session language, a space, then the phrase, so a language
    ''' of "English" reads the key "English Search"; a key missing from Application state yields
    ''' Nothing.
    ''' </summary>
    Private Sub Translate()
        IncidentSearch.Text = Application.Item(Session("Language") & " Search")
        IncidentButton.Text = Application.Item(Session("Language") & " Knowledgebase")
        Worklogs.Text = Application.Item(Session("Language") & " Resolution")
        Button1.Text = Application.Item(Session("Language") & " Associations")
        Attach.Text = Application.Item(Session("Language") & " Attachments")
        Audit.Text = Application.Item(Session("Language") & " Keyword")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        CurrentAssocationsLabel.Text = Application.Item(Session("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(Session("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session("Language") & " Associated To")
        Label1.Text = Application.Item(Session("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        Label2.Text = Application.Item(Session("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session("Language") & " Module")
        Label3.Text = Application.Item(Session("Language") & " Select Criteria")
        Search.Text = Application.Item(Session("Language") & " Search")
        AddAssociation.Text = Application.Item(Session("Language") & " Add Association")
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        SaveCriteria.Text = Application.Item(Session("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Text = Application.Item(Session("Language") & " No")
        DeleteCriteriaYes.Text = Application.Item(Session("Language") & " Yes")
        ClearAssociation.Text = Application.Item(Session("Language") & " Clear")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Errors are routed to the empty exit label only when tracing is off; with any other
        ' Tracing value they propagate.
        If (Session("Tracing") = "False") Then
            On Error GoTo L0
        End If
        ' The session is ended before the redirect, so the login page starts with fresh session
        ' state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
L0:
    End Sub

    Public Function GetServerTime() As DateTime
        ' When tracing is off and the late-bound call fails, control jumps to L0 and the function
        ' returns the default DateTime.
        If (Session("Tracing") = "False") Then
            On Error GoTo L0
        End If
        Dim oIncident As Object
        ' The object is created late-bound by its registered name, so GetServerTime is resolved at
        ' run time rather than checked at compile time.
        oIncident = CreateObject("EasyAccess.biz")
        GetServerTime = oIncident.GetServerTime
        oIncident = Nothing
        Exit Function
L0:
    End Function

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("KnowledgeBase.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The console target is whatever page name was stored in Session under ConsolePage.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        SaveDirtyData()
        ' Only the exact value "Contact" goes to the contact profile page; any other login type
        ' goes to ChangeProfile.aspx.
        If Session("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, _
                                ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new index must be set before BindData so the rebind shows the requested page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Fill the datagrid with data again.
        Session.Remove("KnowledgeBaseAssociationsPageIndex")
        ' The index is kept in Session so the grid can reopen on this page after a redirect back
        ' here.
        Session.Add("KnowledgeBaseAssociationsPageIndex", DataGrid1.CurrentPageIndex)

        BindData()
    End Sub

    ''' <summary>
    ''' A single handler serves several row commands, told apart by CommandName; each If block is
    ''' independent.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "AssociationID_Click" Then
            Dim vAssociationID As String = DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer))
            Session.Remove("KnowledgeBaseAssociationsPageIndex")
            ' Page index, record-lock ID (cell 5), highlighted row and order (cell 7) are saved
            ' before redirecting to this same page, since that reload is what carries them
            ' forward.
            Session.Add("KnowledgeBaseAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockKnowledgeBaseAssociationID")
            Session.Add("RecordLockKnowledgeBaseAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedKnowledgeBaseAssociationID")
            ' The stored value is the row's index within the current grid page, not the
            ' association ID.
            Session.Add("HighlightedKnowledgeBaseAssociationID", e.Item.ItemIndex)
            Session.Remove("KnowledgeBaseAssociationOrder")
            Session.Add("KnowledgeBaseAssociationOrder", e.Item.Cells(7).Text)
            Response.Redirect("KnowledgeBaseAssociations.aspx")
        End If

        If e.CommandName = "C1_Click" Then
            ' This branch reads keys and selection from Datagrid2, so the command is expected from
            ' a Datagrid2 row whose ItemIndex lines up with Datagrid2.DataKeys.
            Dim vAssociatedEAModuleID As String = Datagrid2.DataKeys(CType(e.Item.ItemIndex, Integer))
            Session.Remove("KnowledgeBaseAssociationsDatagrid2PageIndex")
            Session.Add("KnowledgeBaseAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

            ' The first entry of the association-module list is selected and relabelled with the
            ' module currently chosen in EAModule.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text

            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = vAssociatedEAModuleID
            ' The item being associated to is the current knowledgebase record held in Session.
            AssociatedID.Text = Session("CurrentKnowledgeBase")

            AssociatedDescription.Text = e.Item.Cells(1).Text

            ' The clicked row is selected and recoloured gray on white to mark it; BindData2 then
            ' rebinds with the highlighted index stored below.
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White

            ' The stored summary is preferred; without it the description falls back to the
            ' translated word for KnowledgeBase plus the current knowledgebase ID.
            If Not IsNothing(Session("KnowledgeBaseSummary")) Then
                PrimaryDescription.Text = Session("KnowledgeBaseSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session("Language") & " KnowledgeBase") & " " & Session("CurrentKnowledgeBase")
            End If

            Session.Remove("KnowledgeBaseHighlightedModuleAssociationID")
            Session.Add("KnowledgeBaseHighlightedModuleAssociationID", e.Item.ItemIndex)

            BindData2()
        End If

        If e.CommandName = "Description_Click" Then
            ' In DataGrid1 the data key is the module name and cell 2 holds that record's unique
            ' ID.
            Dim vModule As String = DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer))
            Dim vUniqueID As String = e.Item.Cells(2).Text

            ' Only the branch whose name matches exactly runs, clearing that module's pending data
            ' before opening it; an unlisted name clears nothing but still redirects.
            If vModule = "Incident" Then
                Dim oIncident As New bizClass
                oIncident.ClearIncidentDirtyData()
                oIncident = Nothing
            End If

            If vModule = "Problem" Then
                Dim oProblem As New bizClass
                oProblem.ClearProblemDirtyData()
                oProblem = Nothing
            End If

            If vModule = "KnownError" Then
                Dim oKnownError As New bizClass
                oKnownError.ClearKnownErrorDirtyData()
                oKnownError = Nothing
            End If

            If vModule = "Change" Then
                Dim oChange As New bizClass
                oChange.ClearChangeDirtyData()
                oChange = Nothing
            End If

            If vModule = "Task" Then
                Dim oTask As New bizClass
                oTask.ClearTaskDirtyData()
                oTask = Nothing
            End If
            If vModule = "Asset" Then
                Dim oAsset As New bizClass
                oAsset.ClearAssetDirtyData()
                oAsset = Nothing
            End If
            If vModule = "Component" Then
                Dim oComponent As New bizClass
                oComponent.ClearComponentDirtyData()
                oComponent = Nothing
            End If
            If vModule = "Software" Then
                Dim oSoftware As New bizClass
                oSoftware.ClearSoftwareDirtyData()
                oSoftware = Nothing
            End If

            If vModule = "Requisition" Then
                Dim oRequisition As New bizClass
                oRequisition.ClearRequisitionDirtyData()
                oRequisition = Nothing
            End If

            If vModule = "PurchaseOrder" Then
                Dim oPurchaseOrder As New bizClass
                oPurchaseOrder.ClearPurchaseOrderDirtyData()
                oPurchaseOrder = Nothing
            End If

            If vModule = "Project" Then
                Dim oProject As New bizClass
                oProject.ClearProjectDirtyData()
                oProject = Nothing
            End If

            ' Dropping the stored page index means this list is not restored to its old page on
            ' return.
            Session.Remove("KnowledgeBaseAssociationsPageIndex")
            Session.Remove("RecordLock" & vModule & "IDTryAndGetLock")
            ' Keys are built from the module name: for "Problem" they are
            ' RecordLockProblemIDTryAndGetLock and RecordLockProblemID, and the redirect goes to
            ' Problem.aspx.
            Session.Add("RecordLock" & vModule & "IDTryAndGetLock", vUniqueID)

            Session.Remove("RecordLock" & vModule & "ID")
            Session.Add("RecordLock" & vModule & "ID", vUniqueID)
            Response.Redirect(vModule & ".aspx")
        End If
    End Sub

End Class
