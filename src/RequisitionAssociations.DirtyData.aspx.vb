Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class RequisitionAssociations
    Inherits System.Web.UI.Page

    '**********************************************************************************
    '**********************************************************************************
    Public Sub LoadTooltips()
   
        ' When the Tracing session value is "False", any error jumps to Err_Handler and the sub
        ' ends quietly, keeping whatever tooltips were already set. With any other value the error
        ' reaches the caller instead.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
        MainConsole.ToolTip = "Click here to go to the Main Console page."
        ' Search gets a second tooltip further down, and that later text is the one the button
        ' keeps.
        Search.ToolTip = "Click here to Search for Requisitions"
        AddAssociation.ToolTip = "Click here to Add or Modify the Association"
        ClearAssociation.ToolTip = "Click here to clear the page"
        DeleteAssociation.ToolTip = "Click here to Delete the current Association"
        Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
        No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
        SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
        DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
        DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
        DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
        ' Page_Load calls this after it has copied RecordLockRequisitionID into
        ' CurrentRequisition, so the grid tooltip names the locked requisition. With no current
        ' requisition the text ends at "Requisition ".
        DataGrid1.ToolTip = "List of Associations for Requisition " & Session("CurrentRequisition") & ". "
        Datagrid2.ToolTip = "List of available items to be Associated with the Requisition"
        AssociationTypeLabel.ToolTip = "Please select the type of Association"
        StatusLabel.ToolTip = "Please select the Status of the Association"
        Search.ToolTip = "Click here to Search for items to Associate with this Requisition"
        Description.ToolTip = "Please enter a description of the Association"
        AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
        SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."

' The normal path and the error path both arrive here, and nothing follows, so either way the sub
' simply returns.
Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Public Sub SaveDirtyData()

        ' Each block below is independent, so a failing step skips only its own key and the rest
        ' are still saved.
        On Error Resume Next 'missing dirty data, leave the old dirty data intact

        ' SelectedItem is Nothing when the list has no selection, and the earlier session value
        ' then stays in place.
        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            ' Each key is removed and then added again, so the session holds only the value from
            ' this request.
            Session.Remove("RequisitionAssociatedEAModule")
            ' The display text is saved, not the item value. For AssociationType, Page_Load sets
            ' each item's value to the reverse type, so text and value differ there.
            Session.Add("RequisitionAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        ' This pairs with EAModuleID.Text in RestoreDirtyData, which writes the saved text
        ' straight back.
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("RequisitionAssociatedEAModuleID")
            Session.Add("RequisitionAssociatedEAModuleID", EAModuleID.Text)
        End If

        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("RequisitionAssociatedItem")
            Session.Add("RequisitionAssociatedItem", AssociatedDescription.Text)
        End If

        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("RequisitionAssociatedType")
            Session.Add("RequisitionAssociatedType", AssociationType.SelectedItem.Text)
        End If

        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("RequisitionAssociatedStatus")
            Session.Add("RequisitionAssociatedStatus", Status.SelectedItem.Text)
        End If

        If Not IsNothing(Description.Text) Then
            Session.Remove("RequisitionAssociatedDescription")
            Session.Add("RequisitionAssociatedDescription", Description.Text)
        End If

        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("RequisitionPrimaryDescription")
            Session.Add("RequisitionPrimaryDescription", PrimaryDescription.Text)
        End If

        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("RequisitionEAModule")
            Session.Add("RequisitionEAModule", EAModule.SelectedItem.Text)
        End If

        ' The free-text search criteria are saved as typed.
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("RequisitionSearchCriteria")
            Session.Add("RequisitionSearchCriteria", SearchCriteria.Text)
        End If

        ' The text is saved because each item's value is a CriteriaID. RestoreDirtyData looks the
        ' entry up again by text after it rebuilds the list.
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("RequisitionPreSavedCriteria")
            Session.Add("RequisitionPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        ' A Boolean is stored rather than a string, so RestoreDirtyData can assign it straight to
        ' Checked.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("RequisitionGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("RequisitionGlobalCriteria", True)
            Else
                Session.Add("RequisitionGlobalCriteria", False)
            End If

        End If

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Public Sub RestoreDirtyData()
        ' When tracing is off, a failure at any step lands on Err_Handler and every restore after
        ' it is skipped.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim RequisitionObject As Object

        If Not IsNothing(Session("RequisitionAssociatedEAModule")) Then
            ' If no item matches, FindByValue gives Nothing, IndexOf returns -1, and the selection
            ' is cleared. Page_Load fills the module lists with plain strings, so each item's
            ' value equals its text.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("RequisitionAssociatedEAModule")))
        End If

        If Not IsNothing(Session("RequisitionAssociatedEAModuleID")) Then
            EAModuleID.Text = Session("RequisitionAssociatedEAModuleID")
        End If

        If Not IsNothing(Session("RequisitionAssociatedItem")) Then
            AssociatedDescription.Text = Session("RequisitionAssociatedItem")
        End If

        If Not IsNothing(Session("RequisitionGlobalCriteria")) Then
            ' The saved value is the Boolean written by SaveDirtyData.
            GlobalCriteria.Checked = Session("RequisitionGlobalCriteria")
        End If

        If Not IsNothing(Session("RequisitionAssociatedType")) Then
            ' The lookup goes by value, and each AssociationType item's value is the reverse type
            ' set in Page_Load.
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("RequisitionAssociatedType")))
        End If

        If Not IsNothing(Session("RequisitionAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("RequisitionAssociatedStatus")))
        End If

        If Not IsNothing(Session("RequisitionAssociatedDescription")) Then
            Description.Text = Session("RequisitionAssociatedDescription")
        End If

        If Not IsNothing(Session("RequisitionPrimaryDescription")) Then
            PrimaryDescription.Text = Session("RequisitionPrimaryDescription")
        End If

        If Not IsNothing(Session("RequisitionEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("RequisitionEAModule")))
        End If

        ' This empty recordset is replaced by the one EAGet returns below.
        Dim PreSavedCriteriaRecordset As New ADODB.Recordset

        'grab the Pre Saved Criteria
        If Not Trim(EAModule.SelectedItem.Text) = "" Then
            ' The pre-saved list depends on the module chosen in EAModule, so the EAModule
            ' selection has to be restored above before this runs.
            RequisitionObject = CreateObject("EasyAccess.biz")

            ' The rows returned are the global criteria plus the current login's own criteria for
            ' the selected module, sorted by criteria text. Single quotes are doubled so a value
            ' such as a'b goes into the filter as a''b.
            PreSavedCriteriaRecordset = RequisitionObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The list is emptied and refilled on each restore, so entries are not duplicated.
            PreSavedCriteria.Items.Clear()
            ' The blank first entry leaves index 0 as "no saved criteria chosen".
            PreSavedCriteria.Items.Add(" ")

            ' MoveFirst is called only when a row exists, because it fails on an empty recordset.
            If Not PreSavedCriteriaRecordset.EOF Then PreSavedCriteriaRecordset.MoveFirst()

            While Not PreSavedCriteriaRecordset.EOF

                ' Rows with a null Criteria are skipped. Each item shows the criteria text and
                ' carries its CriteriaID as the value.
                If Not IsDBNull(PreSavedCriteriaRecordset.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(PreSavedCriteriaRecordset.Fields("Criteria").Value, PreSavedCriteriaRecordset.Fields("CriteriaID").Value))
                End If

                PreSavedCriteriaRecordset.MoveNext()

            End While
            ' The recordset is closed and the object released once every row has been read.
            PreSavedCriteriaRecordset.Close()
            RequisitionObject = Nothing
        End If

        ' The search text is restored separately from the list, so it comes back even when no
        ' module is selected.
        If Not IsNothing(Session("RequisitionSearchCriteria")) Then
            SearchCriteria.Text = Session("RequisitionSearchCriteria")
        End If

        If Not IsNothing(Session("RequisitionPreSavedCriteria")) Then
            ' When the list was just rebuilt, it holds at least the blank entry. When no module is
            ' selected, it keeps whatever items it already had.
            If PreSavedCriteria.Items.Count > 0 Then
                ' The lookup goes by text to match what SaveDirtyData stored. A name that no
                ' longer exists gives -1 and clears the selection.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("RequisitionPreSavedCriteria")))
            End If
        End If

Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************


    '**********************************************************************************
    '**********************************************************************************
    Public Sub ClearDirtyData()

        ' Errors are ignored so every key is attempted.
        On Error Resume Next

        ' These are the same eleven keys that SaveDirtyData writes, so a later RestoreDirtyData
        ' finds nothing and leaves the controls as Page_Load set them.
        Session.Remove("RequisitionAssociatedEAModule")
        Session.Remove("RequisitionAssociatedEAModuleID")
        Session.Remove("RequisitionAssociatedItem")
        Session.Remove("RequisitionAssociatedType")
        Session.Remove("RequisitionAssociatedStatus")
        Session.Remove("RequisitionAssociatedDescription")
        Session.Remove("RequisitionEAModule")
        Session.Remove("RequisitionSearchCriteria")
        Session.Remove("RequisitionPreSavedCriteria")
        Session.Remove("RequisitionPrimaryDescription")
        Session.Remove("RequisitionGlobalCriteria")

    End Sub
    '**********************************************************************************
    '**********************************************************************************


    '**********************************************************************************
    '**********************************************************************************
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        ' This uses the same Tracing switch as the other handlers: with tracing off, errors end
        ' the handler without a message.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The flag is written as the string "True" and set before the redirect, because the
        ' redirect ends the handling of this request.
        Session.Remove("StartNewRequisition")
        ' The form values are not saved on this path, unlike the Requisition link on
        ' IncidentButton.
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************


    '**********************************************************************************
    '**********************************************************************************
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ' This button and LinkButton1 both go to RequisitionSearch.aspx and differ only in which
        ' flag they set.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The two flags are always set as opposites, so the search page sees exactly one of them
        ' as "True".
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")

        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")

        Response.Redirect("RequisitionSearch.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************


    '**********************************************************************************
    '**********************************************************************************
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' This mirrors LinkButton2 with the flags swapped: pending requisitions become "True" and
        ' My Requisitions "False".
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")

        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")

        Response.Redirect("RequisitionSearch.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The form is saved into the session before the redirect. When the user comes back,
        ' Page_Load calls RestoreDirtyData on its first request and the unsaved edits reappear.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************


    '**********************************************************************************
    '**********************************************************************************
    Private Sub IncidentSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentSearch.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' This button leads to the requisition search page, but it follows the same
        ' save-then-redirect order as the other navigation buttons.
        SaveDirtyData()
        Response.Redirect("RequisitionSearch.aspx")

Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The form is saved before returning to the requisition page, so the edits are waiting
        ' when the user comes back here.
        SaveDirtyData()
        Response.Redirect("Requisition.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The Worklogs label text is set in Page_Load from the worklog count. Clicking it keeps
        ' the current form values.
        SaveDirtyData()
        Response.Redirect("RequisitionWorklog.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Attach behaves the same way and keeps the form values before opening the attachments
        ' page.
        SaveDirtyData()
        Response.Redirect("RequisitionAttachments.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' This redirect does not call SaveDirtyData, so edits made since the last save are not
        ' kept.
        Response.Redirect("RequisitionConsole.aspx")
Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' This handler is also wired to Resolution.Click, and both its handlers send the user to
        ' the approvals page without saving the form.
        Response.Redirect("RequisitionApprovals.aspx")

Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The ImpactedAreas label shows the purchase order count from Page_Load. This handler goes
        ' to the purchase orders page without saving the form.
        Response.Redirect("RequisitionPurchaseOrders.aspx")

Err_Handler:

    End Sub
    '**********************************************************************************
    '**********************************************************************************

    '**********************************************************************************
    '**********************************************************************************
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The Resolution label shows the approval count from Page_Load, and the page it opens is
        ' the approvals page.
        Response.Redirect("RequisitionApprovals.aspx")

Err_Handler:
    End Sub
    '**********************************************************************************
    '**********************************************************************************

End Class
