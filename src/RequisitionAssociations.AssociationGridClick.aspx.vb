' Code-behind for the requisition associations page: it localises the page's captions, handles the
' navigation links and logout, and handles the commands raised by the two association grids.
' Session is the shared state between requests. Grid page indexes, highlighted rows, record-lock
' ids and ordering are written to session before a redirect or rebind, so the reloaded page can
' restore them. Navigation away from the page calls SaveDirtyData before redirecting, and jumping
' to an associated record first calls the bizClass method that clears the target module's dirty
' data.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class RequisitionAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is read from Application state under the key "&lt;language&gt; &lt;phrase&gt;",
    ''' so with Session("Language") set to "French" the first lookup uses the key "French Search".
    ''' </summary>
    Private Sub Translate()
        ' Error trapping is switched on only when Tracing is exactly "False". Then the first
        ' failing lookup jumps to debugend and leaves the remaining captions untranslated. With
        ' any other Tracing value the error is raised to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo debugend
        End If

        IncidentSearch.Text = Application.Item(Session("Language") & " Search")
        IncidentButton.Text = Application.Item(Session("Language") & " Requisition")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Purchase Orders")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session("Language") & " Approvals")
        Attach.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Requisition Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Requisitions")
        LinkButton1.Text = Application.Item(Session("Language") & " My Pending Requisitions")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Requisition")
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
        ' The title label and the criteria label share one key, so they show the same text.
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

debugend:
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo debugend
        End If
        ' The session is abandoned before the redirect, so the login page starts with none of this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
debugend:
    End Sub

    Public Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then
            On Error GoTo debugend
        End If
        ' The business object is created late-bound by ProgID, and GetServerTime is resolved on it
        ' at run time.
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        Dim y As DateTime = bizObject.GetServerTime
        bizObject = Nothing
        Return y
' If trapping is on and the call fails, the function ends without reaching Return, so it yields
' the default DateTime value.
debugend:
    End Function


    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Pending edits are saved before leaving; the console target comes from
        ' Session("ConsolePage") rather than a fixed page.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new index is set before BindData so the rebind shows the requested page, and the
        ' index is kept in session so a later reload can return to it.
        Me.DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("RequisitionAssociationsPageIndex")
        Session.Add("RequisitionAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' One handler serves both grids and dispatches on CommandName; each of the three command
    ''' checks is independent.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Selecting an association stores its lock id (cell 5), row index and order (cell 7), then
        ' reloads this page so it can show that association.
        If e.CommandName = "AssociationID_Click" Then
            Dim primarykey As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("RequisitionAssociationsPageIndex")
            Session.Add("RequisitionAssociationsPageIndex", DataGrid1.CurrentPageIndex)

            Session.Remove("RecordLockRequisitionAssociationID")
            Session.Add("RecordLockRequisitionAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedRequisitionAssociationID")
            Session.Add("HighlightedRequisitionAssociationID", e.Item.ItemIndex)
            Session.Remove("RequisitionAssociationOrder")
            Session.Add("RequisitionAssociationOrder", e.Item.Cells(7).Text)

            Response.Redirect("RequisitionAssociations.aspx")


        End If

        ' C1_Click reads its key from Datagrid2, so it only makes sense for rows raised by the
        ' module search grid.
        If e.CommandName = "C1_Click" Then
            Dim rfqmoduleid As String = Datagrid2.DataKeys(e.Item.ItemIndex)

            Session.Remove("RequisitionAssociationsDatagrid2PageIndex") 'these preserve the current page
            Session.Add("RequisitionAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

            ' The first entry of the associated-module list is renamed to the module currently
            ' chosen in EAModule, and that entry is selected.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text + " " + e.Item.Cells(1).Text
            EAModuleID.Text = rfqmoduleid
            ' The association being built links the current requisition (AssociatedID) to the
            ' chosen module record (EAModuleID).
            AssociatedID.Text = Session("CurrentRequisition")
            AssociatedDescription.Text = e.Item.Cells(1).Text

            ' The chosen row is shown in white on gray, and its index is kept in session for later
            ' requests.
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White

            ' Without a stored summary, the description falls back to the translated word for
            ' Requisition plus the id, for example the "English Requisition" text followed by "
            ' 42" when the current requisition is 42.
            If Not IsNothing(Session("RequisitionSummary")) Then
                PrimaryDescription.Text = Session("RequisitionSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session("Language") & " Requisition") & " " & Session("CurrentRequisition")
            End If

            Session.Remove("RequisitionHighlightedModuleAssociationID")
            Session.Add("RequisitionHighlightedModuleAssociationID", e.Item.ItemIndex)

            BindData2()


        End If

        'navigate from associations grid to the selected record

        If e.CommandName = "Description_Click" Then
            ' For this command DataKeys holds the module name of the associated record, and cell 2
            ' holds that record's id.
            Dim targetModule As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Dim TargetValue As String = e.Item.Cells(2).Text
            ' At most one of these names matches. Its bizClass clear method runs so the target
            ' page does not start from leftover edits. An unrecognised name clears nothing but is
            ' still redirected.
            If targetModule = "Incident" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearIncidentDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Problem" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearProblemDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "KnownError" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearKnownErrorDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Change" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearChangeDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Task" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearTaskDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Asset" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearAssetDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Component" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearComponentDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Software" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearSoftwareDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Requisition" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearRequisitionDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "PurchaseOrder" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearPurchaseOrderDirtyData()
                aobjBizClass = Nothing
            End If

            If targetModule = "Project" Then
                Dim aobjBizClass As New bizClass
                aobjBizClass.ClearProjectDirtyData()
                aobjBizClass = Nothing
            End If

            ' Session keys are built from the module name. For module "Asset" and id "17", both
            ' "RecordLockAssetIDTryAndGetLock" and "RecordLockAssetID" are set to "17" before
            ' going to Asset.aspx, so each module name must match both a page file and that key
            ' pattern.
            Session.Remove("RequisitionAssociationsPageIndex")
            Session.Remove("RecordLock" + targetModule + "IDTryAndGetLock")
            Session.Add("RecordLock" + targetModule + "IDTryAndGetLock", TargetValue)

            Session.Remove("RecordLock" + targetModule + "ID")
            Session.Add("RecordLock" + targetModule + "ID", TargetValue)

            Response.Redirect(targetModule + ".aspx")
        End If

    End Sub

End Class
