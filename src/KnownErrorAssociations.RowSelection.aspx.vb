' Lets the user view and edit the links between the current known error and records in other
' modules. Translate sets every caption from application-level strings looked up by the session
' language. The navigation handlers call SaveDirtyData before they redirect. DataGrid1_Click acts
' on three command names: opening an existing association, picking a candidate item from
' Datagrid2, or jumping to the linked record's own page. State passes between requests through
' Session keys such as page indexes, highlighted rows and record-lock IDs. Errors are trapped only
' when the session "Tracing" value is exactly "False".
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Drawing.Color
Imports Microsoft.Reporting.WebForms

Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each key is the session language, a space, then an English phrase. For example, language
    ''' "French" looks up "French Search".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        KnownErrorButton.Text = Application.Item(Session.Item("Language") & " Known Error")
        WorkLog.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session.Item("Language") & " Resolution")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session.Item("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        MyPendingApprovals.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        MyKnownErrors.Text = Application.Item(Session.Item("Language") & " My Known Errors")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        NewKnownError.Text = Application.Item(Session.Item("Language") & " New Known Error")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        ClearAssociation.Text = Application.Item(Session.Item("Language") & " Clear")
        CurrentAssocationsLabel.Text = Application.Item(Session.Item("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session.Item("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session.Item("Language") & " Associated To")
        Label1.Text = Application.Item(Session.Item("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        Label2.Text = Application.Item(Session.Item("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ' Both search-criteria labels use the same key, so they always show the same text.
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session.Item("Language") & " Module")
        Label3.Text = Application.Item(Session.Item("Language") & " Select Criteria")
        Search.Text = Application.Item(Session.Item("Language") & " Search")
        AddAssociation.Text = Application.Item(Session.Item("Language") & " Add Association")
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        SaveCriteria.Text = Application.Item(Session.Item("Language") & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        ' The two No buttons share one key and the two Yes buttons share another, so both
        ' confirmation prompts read the same.
        DeleteCriteriaNo.Text = Application.Item(Session.Item("Language") & " No")
        DeleteCriteriaYes.Text = Application.Item(Session.Item("Language") & " Yes")
    End Sub

    ''' <summary>
    ''' The session is abandoned before the redirect, so nothing from this session carries over to
    ''' the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        ' Any other Tracing value, including a missing one, leaves no handler set, so errors
        ' surface instead of being swallowed.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
' Normal flow also falls through to this label, which only exits.
ErrorHandler: Exit Sub

    End Sub

    ''' <summary>
    ''' Gets the time from the late-bound "EasyAccess.biz" object made by CreateObject. If an error
    ''' is trapped, the function returns the default DateTime value.
    ''' </summary>
    Public Function GetServerTime() As DateTime

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime

        ' Drops the reference to the late-bound object once the value has been read.
        bizObject = Nothing

ErrorHandler: Exit Function

    End Function

    ''' <summary>
    ''' Saves pending edits before leaving. The destination console page is taken from the session
    ''' rather than fixed here.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect(Session.Item("ConsolePage"))

ErrorHandler: Exit Sub

    End Sub

    ''' <summary>
    ''' Calls SaveDirtyData first, as the console link does, so edits are kept when the user moves
    ''' to the profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorHandler: Exit Sub

    End Sub

    ''' <summary>
    ''' Keeps the new page index in the session as well as on the grid, so it can be restored after
    ''' the redirects this page performs.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("KnownErrorAssociationsPageIndex")
        Session.Add("KnownErrorAssociationsPageIndex", DataGrid1.CurrentPageIndex)

        'Rebind the DataGrid1 control.
        BindData()

ErrorHandler: Exit Sub
    End Sub

    ''' <summary>
    ''' One handler serves several commands, chosen by CommandName. In the C1_Click branch the row
    ''' index refers to a Datagrid2 row, since that branch reads Datagrid2's keys.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim strDataKeyID As String
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If e.CommandName = "AssociationID_Click" Then
            strDataKeyID = DataGrid1.DataKeys(CInt(e.Item.ItemIndex))
            Session.Remove("KnownErrorAssociationsPageIndex")
            Session.Add("KnownErrorAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockKnownErrorAssociationID")
            ' Cell 5 of the clicked row supplies the association ID used as the record-lock key,
            ' and cell 7 supplies the association order.
            Session.Add("RecordLockKnownErrorAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedKnownErrorAssociationID")
            ' This is the row index within the current page only, so it is paired with the page
            ' index saved just above.
            Session.Add("HighlightedKnownErrorAssociationID", e.Item.ItemIndex)
            Session.Remove("KnownErrorAssociationOrder")
            Session.Add("KnownErrorAssociationOrder", e.Item.Cells(7).Text)
            ' Reloads this page so it can pick up the selection from the session values just
            ' stored.
            Response.Redirect("KnownErrorAssociations.aspx")
        End If
        If e.CommandName = "C1_Click" Then
            Dim strDataKeyID2 As String
            strDataKeyID2 = Datagrid2.DataKeys(CInt(e.Item.ItemIndex))

            ' Records Datagrid2's current page so the chosen row can be found again on later
            ' requests.
            Session.Remove("KnownErrorAssociationsDatagrid2PageIndex")
            Session.Add("KnownErrorAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

            ' Fills the add-association form. The first module entry is relabelled with the
            ' selected module's name, EAModuleID gets the Datagrid2 key, and AssociatedID gets the
            ' current known error.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = strDataKeyID2
            AssociatedID.Text = Session.Item("CurrentKnownError")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            ' Gray and White come from the imported System.Drawing.Color, marking the picked row.
            Datagrid2.SelectedItem.BackColor = Gray
            Datagrid2.SelectedItem.ForeColor = White

            ' Falls back to the localized "KnownError" word plus the number. For example, language
            ' "English" and known error 42 give the text stored under "English KnownError"
            ' followed by " 42".
            If Not IsNothing(Session.Item("KnownErrorSummary")) Then
                PrimaryDescription.Text = Session.Item("KnownErrorSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session.Item("Language") & " KnownError") & " " & Session.Item("CurrentKnownError")
            End If

            ' Keeps the picked row index in the session before Datagrid2 is rebound.
            Session.Remove("KnownErrorHighlightedModuleAssociationID")
            Session.Add("KnownErrorHighlightedModuleAssociationID", e.Item.ItemIndex)
            BindData2()
        End If

        If e.CommandName = "Description_Click" Then
            Dim strDataKeyDescription As String
            Dim strDataKeyIDDescription As String
            Dim LO_Controls As bizClass
            Dim strTable As String

            ' For this command, DataGrid1's data key holds the module name, not an ID. The linked
            ' record's ID comes from cell 2.
            strDataKeyDescription = DataGrid1.DataKeys(CInt(e.Item.ItemIndex))
            strDataKeyIDDescription = e.Item.Cells(2).Text
            ' Each recognised module name clears that module's dirty data before navigation, using
            ' a fresh bizClass. A name that matches none of these still redirects, but clears
            ' nothing.
            If strDataKeyDescription = "Incident" Then

                LO_Controls = New bizClass
                LO_Controls.ClearIncidentDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Problem" Then

                LO_Controls = New bizClass
                LO_Controls.ClearProblemDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "KnownError" Then

                LO_Controls = New bizClass
                LO_Controls.ClearKnownErrorDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Change" Then

                LO_Controls = New bizClass
                LO_Controls.ClearChangeDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Task" Then

                LO_Controls = New bizClass
                LO_Controls.ClearTaskDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Asset" Then

                LO_Controls = New bizClass
                LO_Controls.ClearAssetDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Component" Then

                LO_Controls = New bizClass
                LO_Controls.ClearComponentDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Software" Then

                LO_Controls = New bizClass
                LO_Controls.ClearSoftwareDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Requisition" Then

                LO_Controls = New bizClass
                LO_Controls.ClearRequisitionDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "PurchaseOrder" Then

                LO_Controls = New bizClass
                LO_Controls.ClearPurchaseOrderDirtyData()
                LO_Controls = Nothing
            End If
            If strDataKeyDescription = "Project" Then

                LO_Controls = New bizClass
                LO_Controls.ClearProjectDirtyData()
                LO_Controls = Nothing
            End If

            ' The module name builds both the session keys and the target page. For example,
            ' "Problem" with ID 17 sets RecordLockProblemIDTryAndGetLock and RecordLockProblemID
            ' to 17, then opens Problem.aspx.
            strTable = strDataKeyDescription

            ' Unlike the other commands, this one removes the saved page index for this grid
            ' instead of storing it.
            Session.Remove("KnownErrorAssociationsPageIndex")
            Session.Remove("RecordLock" & strTable & "IDTryAndGetLock")
            Session.Add("RecordLock" & strTable & "IDTryAndGetLock", strDataKeyIDDescription)
            Session.Remove("RecordLock" & strTable & "ID")
            Session.Add("RecordLock" & strTable & "ID", strDataKeyIDDescription)
            Response.Redirect(strTable & ".aspx")

        End If

' Every branch ends here. Reaching the label normally or through a trapped error both simply leave
' the handler.
ErrorHandler: Exit Sub

    End Sub

End Class
