' Code-behind for the SLA associations page, covering caption localization, navigation buttons and
' the command handling of two data grids. Captions come from application-level strings keyed by
' the session's language. The grid handlers save selection and paging state in Session before
' redirecting or rebinding, so that the reloaded page can restore it. Picking a row in Datagrid2
' fills the association entry fields. Picking a description in DataGrid1 clears that module's
' dirty data, stores record-lock keys and then opens the module's own page.
Imports System.Web
Imports System.Web.UI

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is read from Application state under a key made of the session language, a
    ''' space and the English phrase. For example, a language of "French" looks up "French Search".
    ''' </summary>
    Private Sub Translate()
        SLAButton.Text = CType(Application.Item(Session.Item("Language") & " Service Level Agreements"), String)
        Button9.Text = CType(Application.Item(Session.Item("Language") & " SLA Associations"), String)
        Button10.Text = CType(Application.Item(Session.Item("Language") & " SLA Attachments"), String)
        AssociationTypeLabel.Text = CType(Application.Item(Session.Item("Language") & " Association Type"), String)
        IsAssociatedToLabel.Text = CType(Application.Item(Session.Item("Language") & " Associated To"), String)
        Label4.Text = CType(Application.Item(Session.Item("Language") & " ID"), String)
        Label1.Text = CType(Application.Item(Session.Item("Language") & " Item Description"), String)
        StatusLabel.Text = CType(Application.Item(Session.Item("Language") & " Status"), String)
        PrimaryDescriptionLabel.Text = CType(Application.Item(Session.Item("Language") & " Description"), String)
        Label2.Text = CType(Application.Item(Session.Item("Language") & " Association Summary"), String)
        SearchCriteriatitleLabel.Text = CType(Application.Item(Session.Item("Language") & " Search Criteria"), String)
        ModuleLabel.Text = CType(Application.Item(Session.Item("Language") & " Module"), String)
        ' Uses the same key as SearchCriteriatitleLabel, so both labels show the same text.
        SearchCriteriaLabel.Text = CType(Application.Item(Session.Item("Language") & " Search Criteria"), String)
        Label3.Text = CType(Application.Item(Session.Item("Language") & " Select Criteria"), String)
        AddAssociation.Text = CType(Application.Item(Session.Item("Language") & " Add Association"), String)
        ClearAssociation.Text = CType(Application.Item(Session.Item("Language") & " Clear"), String)
        DeleteAssociation.Text = CType(Application.Item(Session.Item("Language") & " Delete Association"), String)
        SaveCriteria.Text = CType(Application.Item(Session.Item("Language") & " Save Criteria"), String)
        GlobalCriteria.Text = CType(Application.Item(Session.Item("Language") & " Global Criteria"), String)
        DeletePreSavedCriteria.Text = CType(Application.Item(Session.Item("Language") & " Delete Criteria"), String)
        Search.Text = CType(Application.Item(Session.Item("Language") & " Search"), String)
        MainConsole.Text = CType(Application.Item(Session.Item("Language") & " Main Console"), String)
        SLAConsole.Text = CType(Application.Item(Session.Item("Language") & " Service Level Console"), String)
        HelpLink.Text = CType(Application.Item(Session.Item("Language") & " Help"), String)
        ChangeSettings.Text = CType(Application.Item(Session.Item("Language") & " Change My Profile"), String)
        ChangePassword.Text = CType(Application.Item(Session.Item("Language") & " Change My Password"), String)
        CreateNewAssociation.Text = CType(Application.Item(Session.Item("Language") & " Create New Association"), String)
        Logout.Text = CType(Application.Item(Session.Item("Language") & " Logout"), String)
        Yes.Text = CType(Application.Item(Session.Item("Language") & " Yes"), String)
        No.Text = CType(Application.Item(Session.Item("Language") & " No"), String)
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' The error handler is installed only when Tracing is exactly "False". With any other
        ' value, or none, errors propagate so they can be traced.
        If Session.Item("Tracing") = "False" Then On Error GoTo err_handler

        ' The session is abandoned before the redirect so that Login.aspx starts with a fresh
        ' session.
        Session.Abandon()
        Response.Redirect("Login.aspx")

err_handler:
    End Sub


    Function GetServerTime() As Date
        If Session.Item("Tracing") = "False" Then On Error GoTo err_handler

        Dim obj As Object
        ' The business object is created late-bound by ProgID. If creation or the call fails under
        ' the handler, the function returns the default Date.
        obj = CreateObject("EasyAccess.biz")
        GetServerTime = obj.GetServerTime()
        obj = Nothing
        Exit Function
err_handler:
    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo err_handler

        ' Pending edits are saved before leaving, because the redirect ends processing of this
        ' page.
        SaveDirtyData()
        Response.Redirect(Session.Item("ConsolePage"))

err_handler:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo err_handler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

err_handler:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' Moves to the page that was clicked and remembers it in Session, so later visits can
        ' reopen the same page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex()

        ' Each Session key is removed and then added again, which replaces its stored value.
        Session.Remove("SLAAssociationsPageIndex")
        Session.Add("SLAAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

    ''' <summary>
    ''' Dispatches on CommandName, and any name other than the three handled here is ignored. The
    ''' C1_Click branch reads Datagrid2 while the others read DataGrid1, so this handler serves
    ''' commands from both grids.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "AssociationID_Click" Then

            Dim obj As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            Session.Remove("SLAAssociationsPageIndex")
            Session.Add("SLAAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockSLAAssociationID")
            ' Cell 5 holds the association ID used as the record lock, and cell 7 holds its order.
            ' The redirect back to this page reads them from Session.
            Session.Add("RecordLockSLAAssociationID", e.Item.Cells(5).Text)
            Session.Remove("SLAAssociationOrder")
            Session.Add("SLAAssociationOrder", e.Item.Cells(7).Text)
            Session.Remove("HighlightedSLAAssociationID")
            ' The row index is relative to the current grid page, and it is stored with the page
            ' index above so the same row can be highlighted again.
            Session.Add("HighlightedSLAAssociationID", e.Item.ItemIndex)
            Response.Redirect("SLAAssociations.aspx")

        End If


        If e.CommandName = "C1_Click" Then

            ' The clicked Datagrid2 row's data key becomes the module record ID shown in
            ' EAModuleID.
            Dim obj As String = CType(Datagrid2.DataKeys(e.Item.ItemIndex), String)
            Session.Remove("SLAAssociationsDatagrid2PageIndex")
            Session.Add("SLAAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            ' The first item of AssociatedEAModule is selected and relabeled with the module
            ' chosen in EAModule, so it mirrors the current search module.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text() & " " & e.Item.Cells(1).Text
            EAModuleID.Text = obj
            ' The association belongs to the SLA currently locked in Session under
            ' RecordLockSLAID.
            AssociatedID.Text = Session.Item("RecordLockSLAID")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            ' SelectedIndex must be set first, since SelectedItem is only available once a row is
            ' selected.
            Datagrid2.SelectedIndex = e.Item.ItemIndex  'Highlight the selected row
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray   'Gray background
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            PrimaryDescription.Text = "SLA " & Session.Item("RecordLockSLAID")
            Session.Remove("SLAHighlightedModuleAssociationID")
            Session.Add("SLAHighlightedModuleAssociationID", e.Item.ItemIndex)
            ' Datagrid2 is rebound in place, with no redirect, so the filled-in entry fields stay
            ' on the page.
            BindData2()

        End If


        If e.CommandName = "Description_Click" Then

            ' In DataGrid1 the data key names the target module, for example "Incident", and cell
            ' 2 holds that record's ID.
            Dim obj As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
            Dim obj2 As String = e.Item.Cells(2).Text
            ' Dirty data is cleared only for eleven known module names. Any other key skips the
            ' clearing but still builds the keys and redirect below.
            If obj = "Incident" Then
                Dim biz As New bizClass
                biz.ClearIncidentDirtyData()
                biz = Nothing
            End If
            If obj = "Problem" Then
                Dim biz As New bizClass
                biz.ClearProblemDirtyData()
                biz = Nothing
            End If
            If obj = "KnownError" Then
                Dim biz As New bizClass
                biz.ClearKnownErrorDirtyData()
                biz = Nothing
            End If
            If obj = "Change" Then
                Dim biz As New bizClass
                biz.ClearChangeDirtyData()
                biz = Nothing
            End If
            If obj = "Task" Then
                Dim biz As New bizClass
                biz.ClearTaskDirtyData()
                biz = Nothing
            End If
            If obj = "Asset" Then
                Dim biz As New bizClass
                biz.ClearAssetDirtyData()
                biz = Nothing
            End If
            If obj = "Component" Then
                Dim biz As New bizClass
                biz.ClearComponentDirtyData()
                biz = Nothing
            End If
            If obj = "Software" Then
                Dim biz As New bizClass
                biz.ClearSoftwareDirtyData()
                biz = Nothing
            End If
            If obj = "Requisition" Then
                Dim biz As New bizClass
                biz.ClearRequisitionDirtyData()
                biz = Nothing
            End If
            If obj = "PurchaseOrder" Then
                Dim biz As New bizClass
                biz.ClearPurchaseOrderDirtyData()
                biz = Nothing
            End If
            If obj = "Project" Then
                Dim biz As New bizClass
                biz.ClearProjectDirtyData()
                biz = Nothing
            End If

            ' Removes DataGrid1's stored page index.
            Session.Remove("SLAAssociationsPageIndex")
            ' Both lock keys get the same ID. For example, obj "Change" and obj2 "42" set
            ' RecordLockChangeIDTryAndGetLock and RecordLockChangeID to "42", then redirect to
            ' Change.aspx.
            Session.Remove("RecordLock" & obj & "IDTryAndGetLock")
            Session.Add("RecordLock" & obj & "IDTryAndGetLock", obj2)
            Session.Remove("RecordLock" & obj & "ID")
            Session.Add("RecordLock" & obj & "ID", obj2)
            Response.Redirect(obj & ".aspx")

        End If


    End Sub

End Class
