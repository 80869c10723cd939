Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Tooltips are set only when the session language is English; for any other language this sub
    ''' changes nothing. Search.ToolTip is assigned twice, and the later text is the one that stays.
    ''' </summary>
    Sub LoadTooltips()
        If Session("Language") = "English" Then
            GlobalCriteria.ToolTip = "Click here to make the Search Criteria Global, so all users can see it."
            MainConsole.ToolTip = "Click here to go to the Main Console page."
            Search.ToolTip = "Click here to Search for Changes"
            AddAssociation.ToolTip = "Click here to Add or Modify the Association"
            ClearAssociation.ToolTip = "Click here to clear the page"
            DeleteAssociation.ToolTip = "Click here to Delete the current Association"
            Yes.ToolTip = "Click here to confirm you want to Delete the current Association"
            No.ToolTip = "Click here if you changed your mind, and do not want to Delete the current Association"
            SaveCriteria.ToolTip = "Click here to Save your current Search Criteria for later use."
            DeletePreSavedCriteria.ToolTip = "Click here to delete the current Search Criteria"
            DeleteCriteriaYes.ToolTip = "Click here to confirm you want to delete the current Search Criteria"
            DeleteCriteriaNo.ToolTip = "Click here if you changed your mind, and do not want to delete the current Search Criteria"
            DataGrid1.ToolTip = "List of Associations for Change " & Session("CurrentChange") & ". "
            Datagrid2.ToolTip = "List of available items to be Associated with the Change"
            AssociationTypeLabel.ToolTip = "Please select the type of Association"
            StatusLabel.ToolTip = "Please select the Status of the Association"
            Search.ToolTip = "Click here to Search for items to Associate with this Change"
            Description.ToolTip = "Please enter a description of the Association"
            AssociatedDescription.ToolTip = "Please enter a description of the Associated item"
            SearchCriteria.ToolTip = "Please enter the Search Criteria. Use standard SQL Where clause syntax."

        End If


    End Sub
    ''' <summary>
    ''' Copies the form's current values into session keys so they survive a redirect to another
    ''' page and can be put back by RestoreDirtyData. List controls save the Text of their selected
    ''' item.
    ''' </summary>
    Sub SaveDirtyData()
        ' When tracing is off, any error ends the sub silently at L0, and the keys after the
        ' failing step are not written.
        If Session("Tracing") = "False" Then On Error GoTo L0

        If Not IsNothing(AssociatedEAModule.SelectedItem) Then
            Session.Remove("ChangeAssociatedEAModule")
            Session.Add("ChangeAssociatedEAModule", AssociatedEAModule.SelectedItem.Text)
        End If
        If Not IsNothing(EAModuleID.Text) Then
            Session.Remove("ChangeAssociatedEAModuleID")
            Session.Add("ChangeAssociatedEAModuleID", EAModuleID.Text)
        End If
        If Not IsNothing(AssociatedDescription.Text) Then
            Session.Remove("ChangeAssociatedItem")
            Session.Add("ChangeAssociatedItem", AssociatedDescription.Text)
        End If
        If Not IsNothing(AssociationType.SelectedItem) Then
            Session.Remove("ChangeAssociatedType")
            Session.Add("ChangeAssociatedType", AssociationType.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("ChangeAssociatedStatus")
            Session.Add("ChangeAssociatedStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(Description.Text) Then
            Session.Remove("ChangeAssociatedDescription")
            Session.Add("ChangeAssociatedDescription", Description.Text)
        End If
        If Not IsNothing(PrimaryDescription.Text) Then
            Session.Remove("ChangePrimaryDescription")
            Session.Add("ChangePrimaryDescription", PrimaryDescription.Text)
        End If
        If Not IsNothing(EAModule.SelectedItem) Then
            Session.Remove("ChangeEAModule")
            Session.Add("ChangeEAModule", EAModule.SelectedItem.Text)
        End If
        If Not IsNothing(SearchCriteria.Text) Then
            Session.Remove("ChangeSearchCriteria")
            Session.Add("ChangeSearchCriteria", SearchCriteria.Text)
        End If
        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            Session.Remove("ChangePreSavedCriteria")
            Session.Add("ChangePreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
        End If
        ' The checkbox state is stored as a Boolean, so RestoreDirtyData can cast it straight
        ' back.
        If Not IsNothing(GlobalCriteria) Then
            Session.Remove("ChangeGlobalCriteria")
            If GlobalCriteria.Checked = True Then
                Session.Add("ChangeGlobalCriteria", True)
            Else
                Session.Add("ChangeGlobalCriteria", False)
            End If
        End If
L0:
    End Sub
    ''' <summary>
    ''' Puts the values saved by SaveDirtyData back into the controls, rebuilds the PreSavedCriteria
    ''' list for the restored module, then reselects the saved criterion. The module must be
    ''' restored before the list is built, and the list must be built before its selection is
    ''' restored.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo L0

        If Not IsNothing(Session("ChangeAssociatedEAModule")) Then
            ' Saved Text is looked up with FindByValue, so a selection is restored only where an
            ' item's value equals its text. Otherwise FindByValue returns Nothing, IndexOf gives
            ' -1 and the explicit selection is cleared.
            AssociatedEAModule.SelectedIndex = AssociatedEAModule.Items.IndexOf(AssociatedEAModule.Items.FindByValue(CType(Session("ChangeAssociatedEAModule"), String)))
        End If
        If Not IsNothing(Session("ChangeAssociatedEAModuleID")) Then
            EAModuleID.Text = CType(Session("ChangeAssociatedEAModuleID"), String)
        End If
        If Not IsNothing(Session("ChangeAssociatedItem")) Then
            AssociatedDescription.Text = CType(Session("ChangeAssociatedItem"), String)
        End If
        ' A missing key leaves the checkbox as it is rather than unchecking it.
        If Not IsNothing(Session("ChangeGlobalCriteria")) Then
            GlobalCriteria.Checked = CType(Session("ChangeGlobalCriteria"), Boolean)
        End If
        If Not IsNothing(Session("ChangeAssociatedType")) Then
            AssociationType.SelectedIndex = AssociationType.Items.IndexOf(AssociationType.Items.FindByValue(CType(Session("ChangeAssociatedType"), String)))
        End If
        If Not IsNothing(Session("ChangeAssociatedStatus")) Then
            Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(CType(Session("ChangeAssociatedStatus"), String)))
        End If
        If Not IsNothing(Session("ChangeAssociatedDescription")) Then
            Description.Text = CType(Session("ChangeAssociatedDescription"), String)
        End If
        If Not IsNothing(Session("ChangePrimaryDescription")) Then
            PrimaryDescription.Text = CType(Session("ChangePrimaryDescription"), String)
        End If
        If Not IsNothing(Session("ChangeEAModule")) Then
            EAModule.SelectedIndex = EAModule.Items.IndexOf(EAModule.Items.FindByValue(CType(Session("ChangeEAModule"), String)))
        End If

        ' Build the PreSavedCriteria DropDown on the page
        Dim myObject As Object
        Dim rs01 As New ADODB.Recordset
        ' The criteria list is rebuilt only when a module is selected; otherwise it keeps the
        ' items it already has.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            myObject = CreateObject("EasyAccess.biz")
            ' Loads up to 999 saved criteria that are either global or owned by the current login
            ' for the selected module, sorted by criterion name.
            rs01 = myObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            PreSavedCriteria.Items.Clear()
            ' A single-space entry heads the list as the "no criterion" choice. The other items
            ' show the criterion text with its CriteriaID as value, and rows with a null Criteria
            ' are skipped.
            PreSavedCriteria.Items.Add(" ")

            If Not rs01.EOF Then
                rs01.MoveFirst()
            End If

            While Not rs01.EOF
                If Not IsDBNull(rs01.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New System.Web.UI.WebControls.ListItem(CType(rs01.Fields("Criteria").Value, String), CType(rs01.Fields("CriteriaID").Value, String)))
                End If
                rs01.MoveNext()
            End While

            rs01.Close()
            myObject = Nothing
        End If


        If Not IsNothing(Session("ChangeSearchCriteria")) Then
            SearchCriteria.Text = CType(Session("ChangeSearchCriteria"), String)
        End If

        ' Matched by text rather than value, because the session holds the item's Text while the
        ' list's values are CriteriaIDs.
        If Not IsNothing(Session("ChangePreSavedCriteria")) Then
            If PreSavedCriteria.Items.Count > 0 Then
                PreSavedCriteria.SelectedIndex = PreSavedCriteria.Items.IndexOf(PreSavedCriteria.Items.FindByText(CType(Session("ChangePreSavedCriteria"), String)))
            End If
        End If

L0:
    End Sub
    ''' <summary>
    ''' Removes every key that SaveDirtyData writes, so a later RestoreDirtyData finds nothing to
    ''' put back.
    ''' </summary>
    Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo L0

        Session.Remove("ChangeAssociatedEAModule")
        Session.Remove("ChangeAssociatedEAModuleID")
        Session.Remove("ChangeAssociatedItem")
        Session.Remove("ChangeAssociatedType")
        Session.Remove("ChangeAssociatedStatus")
        Session.Remove("ChangeAssociatedDescription")
        Session.Remove("ChangeEAModule")
        Session.Remove("ChangeSearchCriteria")
        Session.Remove("ChangePreSavedCriteria")
        Session.Remove("ChangePrimaryDescription")
        Session.Remove("ChangeGlobalCriteria")

L0:
    End Sub

    ''' <summary>
    ''' Each navigation button saves the form into the session before leaving, so that returning to
    ''' this page can restore it.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        Response.Redirect("ChangeSearch.aspx")

L0:
    End Sub
    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        Response.Redirect("Change.aspx")

L0:
    End Sub
    Private Sub ImpactedAreasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreasButton.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")

L0:
    End Sub
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")

L0:
    End Sub
    Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeApprovals.aspx")

L0:
    End Sub
    Private Sub WorkLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkLog.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeWorklog.aspx")
L0:
    End Sub
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeFinance.aspx")
L0:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeAttachments.aspx")
L0:
    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeAudit.aspx")
L0:
    End Sub
    Private Sub MyChangeRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyChangeRequests.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        ' Sets the OpenChangeRedirect flag and removes the saved grid page position before going
        ' to the search page.
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")

        Session.Remove("ChangeSearchDatagridPage")

        Response.Redirect("ChangeSearch.aspx")
L0:
    End Sub
    Private Sub MyPendingApprovals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyPendingApprovals.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        ' Sets the MyPendingApprovals flag in the session before going to the search page.
        Session.Remove("MyPendingApprovals")
        Session.Add("MyPendingApprovals", "True")

        Response.Redirect("ChangeSearch.aspx")
L0:
    End Sub
    Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewChangeRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo L0


        ' A new request discards the saved form state instead of saving it, and sets
        ' StartNewChange before opening Change.aspx.
        ClearDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

L0:
    End Sub


    ''' <summary>
    ''' These three links redirect without saving form state and without an error handler.
    ''' </summary>
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        Response.Redirect("ChangeConsole.aspx")

    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")

    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

    End Sub
    ''' <summary>
    ''' Follows the same save-then-redirect pattern, this time to the attributes page.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo L0

        SaveDirtyData()

        Response.Redirect("ChangeAttributes.aspx")

L0:
    End Sub

End Class
