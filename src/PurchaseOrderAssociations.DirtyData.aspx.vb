' Keeps the Associations form of a purchase order alive across page changes by copying its control
' values into session keys that begin with PurchaseOrder. SaveDirtyData writes those keys,
' RestoreDirtyData puts them back into the controls, and ClearDirtyData removes all eleven of
' them. RestoreDirtyData also rebuilds the pre-saved criteria list from the business object before
' it selects the stored entry, so that list depends on the module restored just before it. Six
' navigation handlers save the form before they redirect, and the others redirect without saving.
' LoadTooltips only sets hover text.
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Components
Imports ADODB
Imports FreeTextBoxControls
Imports System.Web.UI.WebControls.DataGrid

Partial Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page
    'DECLARATION OF MAIN CONTROLS ON PAGE
    'Navigation


    'Data Grid Functions
    'End Header Information


    Sub LoadTooltips()
        'header
        GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
        MainConsole.ToolTip = "Click here to go to the Main Console page."

        'associations tooltips
        Search.ToolTip = "Click here to Search for PurchaseOrders"
        AddAssociation.ToolTip = "Click here to Add or Modify the Association"
        ClearAssociation.ToolTip = "Click here to clear the page"
        DeleteAssociation.ToolTip = "Click here to Delete the current Association"
        Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
        No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
        SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
        DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
        DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
        DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"

        ' The purchase order number is read from session when this runs, so the tooltip shows
        ' whatever order is current at load time.
        DataGrid1.ToolTip = "List of Associations for PurchaseOrder " & Session("CurrentPurchaseOrder") & ". "
        Datagrid2.ToolTip = "List of available items to be Associated with the PurchaseOrder"

        AssociationTypeLabel.ToolTip = "Please select the type of Association"
        StatusLabel.ToolTip = "Please select the Status of the Association"
        ' This second assignment to Search replaces the tooltip set a few lines above, so this
        ' wording is the one users see.
        Search.ToolTip = "Click here to Search for items to Associate with this PurchaseOrder"
        Description.ToolTip = "Please enter a description of the Association"
        AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
        SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
    End Sub


    ''' <summary>
    ''' Under Resume Next, a control that throws skips only its own statement and the remaining keys
    ''' are still saved.
    ''' </summary>
    Sub SaveDirtyData()
        'constraints on loading session data
        On Error Resume Next

        'Associations Tab
        'must read in value and add to session "title", can not add value directly
        If IsNothing(AssociatedEAModule.SelectedItem) = False Then
            ' Each key is removed and then added again, so the newest value replaces any earlier
            ' one for the session.
            Session.Remove("PurchaseOrderAssociatedEAModule")
            ' The item's Text is stored, but RestoreDirtyData looks it up with FindByValue, so it
            ' is found again only where the item's value equals its text.
            Session.Add("PurchaseOrderAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If

        'must read in value from a div with a attribute, use value of ID and add to session "title"
        If IsNothing(EAModuleID.Text) = False Then
            Session.Remove("PurchaseOrderAssociatedEAModuleID")
            Session.Add("PurchaseOrderAssociatedEAModuleID", EAModuleID.Text)
        End If

        If IsNothing(AssociatedDescription.Text) = False Then
            Session.Remove("PurchaseOrderAssociatedItem")
            Session.Add("PurchaseOrderAssociatedItem", AssociatedDescription.Text)
        End If

        'must read in value and add to session "title", can not add value directly
        If IsNothing(AssociationType.SelectedItem) = False Then
            Session.Remove("PurchaseOrderAssociatedType")
            ' Stored as text and matched by value on restore, the same as the module dropdown.
            Session.Add("PurchaseOrderAssociatedType", AssociationType.SelectedItem.Text)
        End If

        'must read in value and add to session "title", can not add value directly
        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("PurchaseOrderAssociatedStatus")
            Session.Add("PurchaseOrderAssociatedStatus", Status.SelectedItem.Text)
        End If

        If IsNothing(Description.Text) = False Then
            Session.Remove("PurchaseOrderAssociatedDescription")
            Session.Add("PurchaseOrderAssociatedDescription", Description.Text)
        End If

        'must read in value from a div with a attribute
        If IsNothing(PrimaryDescription.Text) = False Then
            Session.Remove("PurchaseOrderPrimaryDescription")
            Session.Add("PurchaseOrderPrimaryDescription", PrimaryDescription.Text)
        End If

        'searchcriteria.aspx has been removed, moved to a popup module
        'must read in value and add to session "title", can not add value directly
        If IsNothing(EAModule.SelectedItem) = False Then
            Session.Remove("PurchaseOrderEAModule")
            ' This module name also drives the pre-saved criteria query in RestoreDirtyData.
            Session.Add("PurchaseOrderEAModule", EAModule.SelectedItem.Text)
        End If


        If IsNothing(SearchCriteria.Text) = False Then
            Session.Remove("PurchaseOrderSearchCriteria")
            Session.Add("PurchaseOrderSearchCriteria", SearchCriteria.Text)
        End If

        'must read in value and add to session "title", can not add value directly
        If IsNothing(PreSavedCriteria.SelectedItem) = False Then
            Session.Remove("PurchaseOrderPreSavedCriteria")
            ' The criteria name is stored here, not its ID, and RestoreDirtyData matches it with
            ' FindByText.
            Session.Add("PurchaseOrderPreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If

        If IsNothing(GlobalCriteria) = False Then
            Session.Remove("PurchaseOrderGlobalCriteria")
            ' Stored as a real Boolean, so RestoreDirtyData can assign it straight to Checked.
            If GlobalCriteria.Checked = True Then
                Session.Add("PurchaseOrderGlobalCriteria", True)
            Else
                Session.Add("PurchaseOrderGlobalCriteria", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fields are restored in a fixed order, and the module dropdown must be set before the
    ''' criteria list is rebuilt from it.
    ''' </summary>
    Sub RestoreDirtyData()
        Dim objModule As Object, rstModule As New ADODB.Recordset

        'constraints on Restoring data
        If Session("Tracing") = "False" Then
            ' The error jump applies only when tracing is "False"; otherwise an exception escapes
            ' to the caller.
            On Error GoTo EndRestoreDirtyData
        End If
        'END constraints on Loading Session Data

        'Associations Tab
        'searchcriteria.aspx has been removed, moved to a popup module
        'must write to dropdown selectedindex, can not stuff value directly
        If IsNothing(Session("PurchaseOrderAssociatedEAModule")) = False Then
            ' If no item's value matches, FindByValue gives Nothing, IndexOf returns -1 and the
            ' selection is cleared.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("PurchaseOrderAssociatedEAModule")))
        End If

        'must write to a div with attributes, use ID as value
        If IsNothing(Session("PurchaseOrderAssociatedEAModuleID")) = False Then
            EAModuleID.Text = Session("PurchaseOrderAssociatedEAModuleID")
        End If

        If IsNothing(Session("PurchaseOrderAssociatedItem")) = False Then
            AssociatedDescription.Text = Session("PurchaseOrderAssociatedItem")
        End If

        'must write to checkbox status
        If IsNothing(Session("PurchaseOrderGlobalCriteria")) = False Then
            ' The stored Boolean from SaveDirtyData becomes the check state.
            GlobalCriteria.Checked = Session("PurchaseOrderGlobalCriteria")
        End If

        'must write to dropdown selectedindex, can not stuff value directly
        If IsNothing(Session("PurchaseOrderAssociatedType")) = False Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("PurchaseOrderAssociatedType")))
        End If

        'must write to dropdown selectedindex, can not stuff value directly
        If IsNothing(Session("PurchaseOrderAssociatedStatus")) = False Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("PurchaseOrderAssociatedStatus")))
        End If

        If IsNothing(Session("PurchaseOrderAssociatedDescription")) = False Then
            Description.Text = Session("PurchaseOrderAssociatedDescription")
        End If

        If IsNothing(Session("PurchaseOrderPrimaryDescription")) = False Then
            PrimaryDescription.Text = Session("PurchaseOrderPrimaryDescription")
        End If

        If IsNothing(Session("PurchaseOrderEAModule")) = False Then
            ' This selection has to be in place before the next step reads EAModule.SelectedItem.
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("PurchaseOrderEAModule")))
        End If

        ' When no module item is selected, reading its Text throws; with the error jump active,
        ' control goes to the end label and search criteria and pre-saved criteria are not
        ' restored.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            objModule = CreateObject("EasyAccess.biz")
            ' Selects criteria for this module that belong to the current login or are marked
            ' Global, at most 999 rows ordered by name; single quotes are doubled, so a value ab'c
            ' is sent as ab''c.
            rstModule = objModule.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The list is rebuilt on every restore, so entries from an earlier module do not
            ' remain.
            PreSavedCriteria.Items.Clear()
            ' A blank first entry gives the user an empty choice and leaves at least one item
            ' after the rebuild.
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is called only when rows exist, since moving on an empty recordset fails.
            If rstModule.EOF = False Then rstModule.MoveFirst()
            While rstModule.EOF = False
                ' Rows with a null criteria name are skipped and never reach the list.
                If IsDBNull(rstModule.Fields("Criteria").Value) = False Then
                    ' The name becomes the item's text and CriteriaID its value.
                    PreSavedCriteria.Items.Add(New ListItem(rstModule.Fields("Criteria").Value, rstModule.Fields("CriteriaID").Value))
                End If
                rstModule.MoveNext()
            End While
            rstModule.Close()
            objModule = Nothing
        End If

        If IsNothing(Session("PurchaseOrderSearchCriteria")) = False Then
            SearchCriteria.Text = Session("PurchaseOrderSearchCriteria")
        End If

        If IsNothing(Session("PurchaseOrderPreSavedCriteria")) = False Then
            ' After a rebuild the list holds at least the blank entry; if the module step was
            ' skipped, the list may be empty and no selection is attempted.
            If PreSavedCriteria.Items.Count > 0 Then
                ' The entry whose text matches the stored name is selected, keeping its ID as value.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("PurchaseOrderPreSavedCriteria")))
            End If
        End If

        'END Loading Session Data from Dropdowns
EndRestoreDirtyData:
    End Sub

    ''' <summary>
    ''' Removes every key SaveDirtyData writes, so the next RestoreDirtyData leaves the controls as
    ''' they load.
    ''' </summary>
    Sub ClearDirtyData()
        'constraints on clearing session data
        On Error Resume Next
        'END constraints on Clearing Session Data

        'Associations Tab
        Session.Remove("PurchaseOrderAssociatedEAModule")
        ' Resume Next lets the remaining removals run even if one of them fails.
        Session.Remove("PurchaseOrderAssociatedEAModuleID")
        Session.Remove("PurchaseOrderAssociatedItem")
        Session.Remove("PurchaseOrderAssociatedType")
        Session.Remove("PurchaseOrderAssociatedStatus")
        Session.Remove("PurchaseOrderAssociatedDescription")
        Session.Remove("PurchaseOrderEAModule")
        Session.Remove("PurchaseOrderSearchCriteria")
        Session.Remove("PurchaseOrderPreSavedCriteria")
        Session.Remove("PurchaseOrderPrimaryDescription")
        Session.Remove("PurchaseOrderGlobalCriteria")

    End Sub

    ''' <summary>
    ''' Sets a flag for the search page and leaves without saving the form, so unsaved edits here
    ''' are not kept in session.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ShowError
        End If
        'End Tracing Code
        Session.Remove("MyPurchaseOrderRedirect")
        ' The flag is the string "True", not a Boolean.
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
ShowError:
    End Sub

    ''' <summary>
    ''' The same pattern as above, with the pending-order flag sent to the same search page.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ShowError
        End If
        'End Tracing Code
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
ShowError:
    End Sub

    ''' <summary>
    ''' Saving must come before the redirect, because Response.Redirect ends the response and code
    ''' after it does not run.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Saving first lets the search page leave and return without losing the form.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrder.aspx")
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        SaveDirtyData()
        Response.Redirect("PurchaseOrderAttachments.aspx")
    End Sub

    ''' <summary>
    ''' Redirects without saving, so edits made on this form are not stored in session.
    ''' </summary>
    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        SaveDirtyData()
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' The preview page opens without saving, so any unsaved association fields are lost on return.
    ''' </summary>
    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub

    ''' <summary>
    ''' No save here either, so the form comes back with whatever was last stored in session.
    ''' </summary>
    Protected Sub Approvals_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("PurchaseOrderApprovals.aspx")
    End Sub
End Class
