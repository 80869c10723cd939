' Localizes the asset associations page and handles some of its buttons. Captions come from
' application-level strings keyed by the session's language name plus an English phrase, and
' tooltips are set only for English. One handler cancels a pending deletion of saved search
' criteria. Navigation handlers save pending edits through SaveDirtyData before redirecting to a
' sibling asset page. The code shares state through Session "Language", "CurrentAsset" and
' "Tracing", and through the Application string table.
Imports System.Data.OleDb

Partial Class AssetAssociations
    Inherits System.Web.UI.Page

#Region "Translate"

    ''' <summary>
    ''' Builds each lookup key as the session language, a space and a fixed English phrase, so a
    ''' language of "English" reads "English Search" for the search button. The phrases themselves
    ''' are never shown; if a key is absent, the control gets no text from the table.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Asset.Text = Application.Item(Session.Item("Language") & " Asset")
        Components.Text = Application.Item(Session.Item("Language") & " Components")
        Attributes.Text = Application.Item(Session.Item("Language") & " Attributes")
        Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        Schedule.Text = Application.Item(Session.Item("Language") & " Schedule")
        AssociationLabel.Text = Application.Item(Session.Item("Language") & " Asset Associations")
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Details")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        AssociationTypeLabel.Text = Application.Item(Session.Item("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session.Item("Language") & " Associated To")
        Label4.Text = Application.Item(Session.Item("Language") & " ID")
        Label1.Text = Application.Item(Session.Item("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        Label2.Text = Application.Item(Session.Item("Language") & " Association Summary")
        ModuleLabel.Text = Application.Item(Session.Item("Language") & " Module")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        CurrentAssocationsLabel.Text = Application.Item(Session.Item("Language") & " Current Associations")
        Label3.Text = Application.Item(Session.Item("Language") & " Select Criteria")
        ' The Search button uses the same " Search" key as SearchButton, so both always show the
        ' same caption.
        Search.Text = Application.Item(Session.Item("Language") & " Search")
        AddAssociation.Text = Application.Item(Session.Item("Language") & " Add Association")
        ClearAssociation.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete")
        ' The delete-association confirmation pair and the delete-criteria confirmation pair
        ' (below) share the " Yes" and " No" keys.
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        SaveCriteria.Text = Application.Item(Session.Item("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        DeleteCriteriaYes.Text = Application.Item(Session.Item("Language") & " Yes")
        DeleteCriteriaNo.Text = Application.Item(Session.Item("Language") & " No")
        CreateNewComponent.Text = Application.Item(Session.Item("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session.Item("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session.Item("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CreateNewAssociation.Text = Application.Item(Session.Item("Language") & " Create New Association")
        Licenses.Text = Application.Item(Session.Item("Language") & " Licenses")
    End Sub

#End Region

#Region "DeleteCriteria"

    ''' <summary>
    ''' Cancels the two-step deletion of saved criteria by returning the buttons to their starting
    ''' state, with deletion available and confirmation not.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click

        DeletePreSavedCriteria.Enabled = True
        ' Uses the same translated caption that Translate gives this button.
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        ' Disabling both confirmation buttons means neither can post back until the delete button
        ' is used again.
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub

#End Region

''' <summary>
''' Tooltips are set only when the session language is exactly "English". For any other value,
''' including a missing one, every tooltip keeps whatever it had before.
''' </summary>
Public Sub LoadTooltips()
        'loads tooltips

        If Session.Item("Language") = "English" Then
            '---Asset Detail
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            SearchButton.ToolTip = "Click here to Search for Assets"
            ' This tooltip is assigned again further down, and that later text is the one the
            ' button keeps.
            Me.Search.ToolTip = "Click here to Search for Assets"
            ' Asset-specific tooltips append Session "CurrentAsset" as it is at call time. If this
            ' runs before that value is set, the text ends with nothing after "Asset ".
            Me.Asset.ToolTip = "Click here to see the details of Asset " & Session.Item("CurrentAsset")
            Components.ToolTip = "Click here to view the Components for Asset " & Session.Item("CurrentAsset")
            Attributes.ToolTip = "Click here to view the Attributes for Asset " & Session.Item("CurrentAsset")
            Finances.ToolTip = "Click here to view the Finances details for Asset " & Session.Item("CurrentAsset")
            Schedule.ToolTip = "Click here to view the Schedules for Asset " & Session.Item("CurrentAsset")
            Associations.ToolTip = "Current Page - Asset Associations"
            Attachments.ToolTip = "Click here to Add or View Attachments for Asset " & Session.Item("CurrentAsset")
            Me.Audit.ToolTip = "Click here to view Audit History for this Asset"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            ' The trailing ". " after the asset value becomes part of the grid's tooltip.
            DataGrid1.ToolTip = "List of Associations for Asset " & Session.Item("CurrentAsset") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Asset"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            Me.Search.ToolTip = "Click here to Search for items to Associate with this Asset"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            ' The wording tells users to type criteria as a SQL WHERE clause.
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If
    End Sub

#Region "Redirect"

    ''' <summary>
    ''' Switches to the asset detail page after saving pending edits.
    ''' </summary>
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        ' Error trapping is turned on only when Tracing is the exact string "False". For any other
        ' value, errors from SaveDirtyData or the redirect are not trapped by this handler.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The save runs first because the redirect leaves the page, so any edits not yet stored
        ' here would not carry over to the next page.
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
        Exit Sub
' Trapped errors land here and the handler ends without redirecting, so the user stays on this
' page.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses the same pattern as Asset_Click, saving first and then going to the components page.
    ''' When Tracing is "False", a failure leaves the user on this page.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses the same pattern as Asset_Click, saving first and then going to the attributes page,
    ''' with the same error handling.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
        Exit Sub
ErrorHandler:
    End Sub

#End Region

End Class
