' Keeps unsaved entries on the software associations page by copying form values into Session
' before the user leaves for a sibling page, and copying them back later. The navigation handlers
' call SaveDirtyData and then redirect; the create-new handlers call ClearDirtyData instead, so
' the next page starts empty. RestoreDirtyData reads the same Session keys back. When a module is
' selected, it first rebuilds the pre-saved criteria list from EasyAccess, because the stored
' criteria can only be reselected once that list is filled. Most handlers arm their error trap
' only when Session("Tracing") is exactly "False", so with tracing on, errors surface.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls 
Imports System.Web.UI.HtmlControls
Imports ADODB


Partial Class SoftwareAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets hover text only when Session("Language") equals "English"; for any other value the
    ''' controls keep whatever tooltips they already had. Several texts append
    ''' Session("CurrentSoftware") so the hint names the record being shown.
    ''' </summary>
    Public Sub LoadTooltips()

        If (Session("Language") = "English") Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            SearchButton.ToolTip = "Click here to Search for Softwares"
            Search.ToolTip = "Click here to Search for Softwares"
            Software.ToolTip = "Click here to see the details of Software " & Session("CurrentSoftware")
            Components.ToolTip = "Click here to view the Components for Software " & Session("CurrentSoftware")
            Attributes.ToolTip = "Click here to view the Attributes for Software " & Session("CurrentSoftware")
            Finances.ToolTip = "Click here to view the Finances details for Software " & Session("CurrentSoftware")
            Schedule.ToolTip = "Click here to view the Schedules for Software " & Session("CurrentSoftware")
            Associations.ToolTip = "Current Page - Software Associations"
            Attachments.ToolTip = "Click here to Add or View Attachments for Software " & Session("CurrentSoftware")
            Audit.ToolTip = "Click here to view Audit History for this Software"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            DataGrid1.ToolTip = "List of Associations for Software " & Session("CurrentSoftware") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Software"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            ' This second assignment to Search replaces the earlier one, so this is the text the
            ' control ends up with.
            Search.ToolTip = "Click here to Search for items to Associate with this Software"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."
        End If

    End Sub 'LoadTooltips
    ''' <summary>
    ''' Shared pattern for the tab handlers: when the trap is armed, any error jumps to ErrorTrap
    ''' and the handler ends quietly without redirecting. SaveDirtyData has to run before
    ''' Response.Redirect, because the redirect ends processing of this request and later lines
    ''' would not run.
    ''' </summary>
    Private Sub Software_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Software.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()
        Response.Redirect("Software.aspx")
ErrorTrap:
    End Sub
    ''' <summary>
    ''' The Components tab leads to SoftwareLicenses.aspx.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()
        Response.Redirect("SoftwareLicenses.aspx")
ErrorTrap:
    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
ErrorTrap:
    End Sub
    ''' <summary>
    ''' On Error Resume Next lets a failure on one control skip just that statement, so the
    ''' remaining values are still saved. Each key is removed and then added again, so the new value
    ''' replaces any older one. Drop-downs are saved by their selected item's Text, not its Value.
    ''' </summary>
    Public Sub SaveDirtyData()
        'This procedure may be called if there is no dirty data
        On Error Resume Next

        If (Not IsNothing(AssociatedEAModule.SelectedItem)) Then
            Session.Remove("SoftwareAssociatedEAModule")
            Session.Add("SoftwareAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        ' A TextBox's Text is normally an empty string rather than Nothing, so this key is stored
        ' even when the box is blank, and a later restore then blanks the box.
        If (Not IsNothing(EAModuleID.Text)) Then
            Session.Remove("SoftwareAssociatedEAModuleID")
            Session.Add("SoftwareAssociatedEAModuleID", EAModuleID.Text)
        End If
        If (Not IsNothing(AssociatedDescription.Text)) Then
            Session.Remove("SoftwareAssociatedItem")
            Session.Add("SoftwareAssociatedItem", AssociatedDescription.Text)
        End If
        If (Not IsNothing(PrimaryDescription.Text)) Then
            Session.Remove("SoftwarePrimaryDescription")
            Session.Add("SoftwarePrimaryDescription", PrimaryDescription.Text)
        End If

        If (Not IsNothing(AssociationType.SelectedItem)) Then
            Session.Remove("SoftwareAssociatedType")
            Session.Add("SoftwareAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If (Not IsNothing(Status.SelectedItem)) Then
            Session.Remove("SoftwareAssociatedStatus")
            Session.Add("SoftwareAssociatedStatus", Status.SelectedItem.Text)
        End If
        If (Not IsNothing(Description.Text)) Then
            Session.Remove("SoftwareAssociatedDescription")
            Session.Add("SoftwareAssociatedDescription", Description.Text)
        End If

        If (Not IsNothing(EAModule.SelectedItem)) Then
            Session.Remove("SoftwareEAModule")
            Session.Add("SoftwareEAModule", EAModule.SelectedItem.Text)
        End If
        If (Not IsNothing(SearchCriteria.Text)) Then
            Session.Remove("SoftwareSearchCriteria")
            Session.Add("SoftwareSearchCriteria", SearchCriteria.Text)
        End If
        If (Not IsNothing(PreSavedCriteria.SelectedItem)) Then
            Session.Remove("SoftwarePreSavedCriteria")
            Session.Add("SoftwarePreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' The checkbox state is stored as a Boolean True or False, not as a string.
        If (Not IsNothing(GlobalCriteria)) Then
            Session.Remove("SoftwareGlobalCriteria")
            If (GlobalCriteria.Checked = True) Then
                Session.Add("SoftwareGlobalCriteria", True)
            Else
                Session.Add("SoftwareGlobalCriteria", False)
            End If
        End If
    End Sub  'SaveDirtyData
    ''' <summary>
    ''' Only keys present in Session are applied; controls whose key is missing keep their current
    ''' values. The steps must stay in order: EAModule is restored first, then the criteria list is
    ''' rebuilt for it, and only then is the saved criteria selected.
    ''' </summary>
    Public Sub RestoreDirtyData()
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If


        If (Not IsNothing(Session("SoftwareAssociatedEAModule"))) Then
            ' The saved item Text is looked up as a Value. When no item has that value,
            ' FindByValue returns Nothing, IndexOf gives -1, and setting SelectedIndex to -1
            ' leaves nothing selected.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(Session("SoftwareAssociatedEAModule")))
        End If
        If (Not IsNothing(Session("SoftwareAssociatedEAModuleID"))) Then
            EAModuleID.Text = Session("SoftwareAssociatedEAModuleID")
        End If
        If (Not IsNothing(Session("SoftwareAssociatedItem"))) Then
            AssociatedDescription.Text = Session("SoftwareAssociatedItem")
        End If
        If (Not IsNothing(Session("SoftwareAssociatedType"))) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(Session("SoftwareAssociatedType")))
        End If
        If (Not IsNothing(Session("SoftwareAssociatedStatus"))) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Session("SoftwareAssociatedStatus")))
        End If
        If (Not IsNothing(Session("SoftwareAssociatedDescription"))) Then
            Description.Text = Session("SoftwareAssociatedDescription")
        End If
        If (Not IsNothing(Session("SoftwarePrimaryDescription"))) Then
            PrimaryDescription.Text = Session("SoftwarePrimaryDescription")
        End If
        If (Not IsNothing(Session("SoftwareGlobalCriteria"))) Then
            ' With Option Strict Off, the Object read from Session converts to Boolean implicitly.
            GlobalCriteria.Checked = Session("SoftwareGlobalCriteria")
        End If
        If (Not IsNothing(Session("SoftwareEAModule"))) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(Session("SoftwareEAModule")))
        End If
        Dim EventObj As Object
        ' This new Recordset is replaced by the one EAGet returns below.
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        'If the User selected a different EAModule previously, then I need to reload the Pre-Saved Search Criteria
        '  in the drop-down list, and the user needs to click search again to reload data matching the Search Criteria
        If (Trim(EAModule.SelectedItem.Text) <> "") Then
            ' The late-bound object is created only when a module is chosen, so no lookup is made
            ' for a blank module.
            EventObj = CreateObject("EasyAccess.biz") 'Instantiate EasyAccess
            ' Fetches the saved criteria visible to this user: rows whose AgentID is 'Global' or
            ' the current login, for the selected module, sorted by Criteria ascending. Single
            ' quotes are doubled before being placed in the filter, so a value a'b is sent as a''b
            ' and stays inside its quoted literal.
            rs = EventObj.EAGet("SearchCriteria", "Criteria, CriteriaID", _
                "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The old entries are cleared so the list isn't duplicated. A single-space entry is
            ' added first, so the list always starts with a blank choice.
            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            ' MoveFirst is guarded because calling it on an empty recordset raises an error; with
            ' no rows, the loop is skipped and only the blank entry remains.
            If Not rs.EOF Then rs.MoveFirst()
            While Not rs.EOF 'Loop through all records
                ' Rows with a Null Criteria are skipped. Each added item shows the criteria name
                ' as its text and carries CriteriaID as its value.
                If Not IsDBNull(rs.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
                End If
                rs.MoveNext()
            End While
            ' The recordset is closed and the EasyAccess reference is dropped once the list is
            ' built.
            rs.Close()
            EventObj = Nothing
        End If
        If (Not IsNothing(Session("SoftwareSearchCriteria"))) Then
            SearchCriteria.Text = Session("SoftwareSearchCriteria")
        End If
        If (Not IsNothing(Session("SoftwarePreSavedCriteria"))) Then
            ' The entry whose text matches the stored name is selected, keeping its ID as value.
            If (PreSavedCriteria.Items.Count > 0) Then
                ' FindByText is used here because SaveDirtyData stored the item's Text while the
                ' value holds the ID. When no entry matches, IndexOf returns -1 and nothing is
                ' selected.
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(Session("SoftwarePreSavedCriteria")))
            End If
        End If
ErrorTrap:
    End Sub  'RestoreDirtyData
    ''' <summary>
    ''' Removes exactly the eleven keys SaveDirtyData writes. Removing a key that isn't present does
    ''' nothing, so calling this with nothing saved is harmless.
    ''' </summary>
    Public Sub ClearDirtyData()
        'This procedure tends to get called even when there is no dirty data in Session variables.
        On Error Resume Next
        Session.Remove("SoftwareAssociatedEAModule")
        Session.Remove("SoftwareAssociatedEAModuleID")
        Session.Remove("SoftwareAssociatedItem")
        Session.Remove("SoftwareAssociatedType")
        Session.Remove("SoftwareAssociatedStatus")
        Session.Remove("SoftwareAssociatedDescription")
        Session.Remove("SoftwarePrimaryDescription")
        Session.Remove("SoftwareEAModule")
        Session.Remove("SoftwareSearchCriteria")
        Session.Remove("SoftwarePreSavedCriteria")
        Session.Remove("SoftwareGlobalCriteria")
    End Sub
    ''' <summary>
    ''' This handler arms no error trap, so any error from the save or the redirect always
    ''' propagates.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")
ErrorTrap:
    End Sub
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        SaveDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
ErrorTrap:
    End Sub
    ''' <summary>
    ''' Prepares a blank new software record. Saved form data, the lock key and the highlighted
    ''' component are removed, and the StartNewSoftware and CreateNewSoftware flags are set. The
    ''' grid is then emptied and the tabs that need an existing record are disabled before moving to
    ''' Software.aspx.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        ClearDirtyData()
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        ' The flags are stored as the string "True", unlike the Boolean kept for the
        ' global-criteria checkbox.
        Session.Add("StartNewSoftware", "True")
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind() 'Rebind the data
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("SoftwareHighlightedComponentID")
        Response.Redirect("Software.aspx")
ErrorTrap:
    End Sub
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        ' The data is cleared rather than saved, so the components page does not pick up entries
        ' from this page.
        ClearDirtyData()
        Response.Redirect("SoftwareComponents.aspx")
ErrorTrap:
    End Sub
    Private Sub CreateNewAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAssociation.Click
        If (Session("Tracing") = "False") Then
            On Error GoTo ErrorTrap
        End If

        ClearDirtyData()
        ' Redirects back to this same page; because the keys were just removed, RestoreDirtyData
        ' on the fresh request finds nothing and the controls keep their defaults.
        Response.Redirect("SoftwareAssociations.aspx")
ErrorTrap:
    End Sub
    ''' <summary>
    ''' SaveDirtyData isn't called here, so edits made since the last save are not kept, while keys
    ''' saved earlier stay in Session.
    ''' </summary>
    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
