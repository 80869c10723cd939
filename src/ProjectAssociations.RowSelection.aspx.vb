' Handles captions, navigation and row clicks for the project associations page. Translate sets
' each caption from an Application entry keyed by the session language plus an English phrase. The
' navigation handlers call SaveDirtyData before redirecting. DataGrid1_Click dispatches on the
' command name: choosing an existing association stores its lock ID, highlight index and order in
' session and reloads the page, choosing a Datagrid2 row fills the new-association fields, and
' clicking a description clears that module's pending data and opens the module's page. Grid page
' indexes are kept in session so the grids can reopen on the same page.
Option Strict Off
Option Explicit On

Imports System.Web.UI.Page
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each key is the language name, a space and an English phrase; with Language "French",
    ''' SearchButton reads Application "French Search". If Language is Nothing, the key becomes "
    ''' Search".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ProjectButton.Text = Application.Item(Session.Item("Language") & " Project")
        Resources.Text = Application.Item(Session.Item("Language") & " Resources")
        Phases.Text = Application.Item(Session.Item("Language") & " Phases")
        Items.Text = Application.Item(Session.Item("Language") & " Items")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Dependencies.Text = Application.Item(Session.Item("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session.Item("Language") & " Tracking")
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session.Item("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session.Item("Language") & " Associated To")
        Label4.Text = Application.Item(Session.Item("Language") & " ID")
        Label1.Text = Application.Item(Session.Item("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        Label2.Text = Application.Item(Session.Item("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session.Item("Language") & " Module")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        Label3.Text = Application.Item(Session.Item("Language") & " Select Criteria")
        AddAssociation.Text = Application.Item(Session.Item("Language") & " Add Association")
        ClearAssociation.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        SaveCriteria.Text = Application.Item(Session.Item("Language") & " Save Criteria")
        GlobalCriteria.Text = Application.Item(Session.Item("Language") & " Global Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        Search.Text = Application.Item(Session.Item("Language") & " Search")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session.Item("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Projects")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' The error trap is set only when tracing is off: errors then jump to the empty
        ' ErrorHandler label and the sub ends quietly, while with tracing on they propagate.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Abandoning before the redirect means Login.aspx is reached without this user's session
        ' values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Late binding through CreateObject relies on Option Strict Off. If an error is trapped, the
    ''' function ends without Return and yields the default DateTime, DateTime.MinValue.
    ''' </summary>
    Function GetServerTime() As DateTime
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim obj = CreateObject("EasyAccess.biz")
        Dim t = obj.GetServerTime
        ' Drops the reference to the object before the value is returned.
        obj = Nothing
        Return t
ErrorHandler:
    End Function
    ''' <summary>
    ''' Saves pending edits first so they are not lost when leaving for Project.aspx.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveDirtyData()
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The console page comes from session, so each user returns to whichever console was
        ' stored for them.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'goes to page for the user to change their options, ie number of records per page to display and also the text format and colour scheme.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub


    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'When the user clicks on any of the pages the datagrid is set to the new page which is actually displayed it is this event which actually displays the new page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Removing and then adding replaces any earlier index, which lets the grid be restored to
        ' this page later.
        Session.Remove("ProjectAssociationsPageIndex")
        Session.Add("ProjectAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        ' Rebinding is needed because setting CurrentPageIndex alone does not refresh the rows
        ' shown.
        Call BindData()

    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'This is the subroutine that is called when the user clicks on any item in the datagrid. In effect it is selecting an item, so alot of the code here is
        'concerned with either saving a selected item for use in other subroutines or setting/removing objects within that item.
        'It is better to get the Key from
        'the datakeys object rather than from the text of the cell because if you have a key that is not a string like a date in other applications then
        'you need to keep the data type, which you do by using the key and havn't messed with the value.
        Dim strData As String
        ' Selecting an existing association keeps its details in session and reloads the page so
        ' they can be used after the redirect.
        If e.CommandName = "AssociationID_Click" Then
            strData = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("ProjectAssociationsPageIndex")
            Session.Add("ProjectAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockProjectAssociationID")
            ' Cell 5 holds the association ID used for locking; it is read as display text, unlike
            ' the data key.
            Session.Add("RecordLockProjectAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedProjectAssociationID")
            ' ItemIndex is the row's position within the current page, so it is meaningful only
            ' together with the stored page index.
            Session.Add("HighlightedProjectAssociationID", e.Item.ItemIndex)
            Session.Remove("ProjectAssociationOrder")
            ' Cell 7 holds the association's order value, kept for use after the reload.
            Session.Add("ProjectAssociationOrder", e.Item.Cells(7).Text)
            Response.Redirect("ProjectAssociations.aspx")
        End If
        ' Datagrid2 rows are candidates for a new association; this fills the form without
        ' redirecting.
        If e.CommandName = "C1_Click" Then
            strData = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("ProjectAssociationsDatagrid2PageIndex")
            Session.Add("ProjectAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            ' The first dropdown entry is renamed to the module chosen in EAModule and selected,
            ' so the associated module shows whatever module was searched.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = strData
            ' The current project is stored as the associated ID, and the row's key goes into
            ' EAModuleID.
            AssociatedID.Text = Session("CurrentProject")
            ' This assignment replaces the module-plus-description text set above, so the field
            ' ends with cell 1 alone.
            AssociatedDescription.Text = e.Item.Cells(1).Text
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            ' Gray background with white text marks the chosen row until the next rebind.
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
            ' Without a stored summary, a fallback is built: with Application "English Project" =
            ' "Project" and CurrentProject 42, it shows "Project 42".
            If Not IsNothing(Session("ProjectSummary")) Then
                PrimaryDescription.Text = Session("ProjectSummary")
            Else
                PrimaryDescription.Text = Application.Item(Session.Item("Language") & " Project") & " " & Session("CurrentProject")
            End If
            Session.Remove("ProjectHighlightedModuleAssociationID")
            Session.Add("ProjectHighlightedModuleAssociationID", e.Item.ItemIndex)
            ' BindData2 refreshes the second grid after the selection is recorded.
            Call BindData2()
        End If

        ' Here the data key names the target module, such as "Incident", and cell 2 holds that
        ' record's ID.
        If e.CommandName = "Description_Click" Then
            strData = DataGrid1.DataKeys(e.Item.ItemIndex)
            Dim ModuleName As String = e.Item.Cells(2).Text
            Dim bizObject As bizClass
            ' Each matching module name has its pending data cleared, so the module page opens
            ' from the stored record. Comparisons are exact and case-sensitive; an unmatched name
            ' clears nothing but still gets the session keys and redirect below.
            If strData = "Incident" Then
                bizObject = New bizClass
                bizObject.ClearIncidentDirtyData()
                bizObject = Nothing
            End If
            If strData = "Problem" Then
                bizObject = New bizClass
                bizObject.ClearProblemDirtyData()
                bizObject = Nothing
            End If
            If strData = "KnownError" Then
                bizObject = New bizClass
                bizObject.ClearKnownErrorDirtyData()
                bizObject = Nothing
            End If
            If strData = "Change" Then
                bizObject = New bizClass
                bizObject.ClearChangeDirtyData()
                bizObject = Nothing
            End If
            If strData = "Task" Then
                bizObject = New bizClass
                bizObject.ClearTaskDirtyData()
                bizObject = Nothing
            End If
            If strData = "Asset" Then
                bizObject = New bizClass
                bizObject.ClearAssetDirtyData()
                bizObject = Nothing
            End If
            If strData = "Component" Then
                bizObject = New bizClass
                bizObject.ClearComponentDirtyData()
                bizObject = Nothing
            End If
            If strData = "Software" Then
                bizObject = New bizClass
                bizObject.ClearSoftwareDirtyData()
                bizObject = Nothing
            End If
            If strData = "Requisition" Then
                bizObject = New bizClass
                bizObject.ClearRequisitionDirtyData()
                bizObject = Nothing
            End If
            If strData = "PurchaseOrder" Then
                bizObject = New bizClass
                bizObject.ClearPurchaseOrderDirtyData()
                bizObject = Nothing
            End If
            If strData = "Project" Then
                bizObject = New bizClass
                bizObject.ClearProjectDirtyData()
                bizObject = Nothing
            End If
            ' Only DataGrid1's stored page index is dropped; Datagrid2's index is left as it was.
            Session.Remove("ProjectAssociationsPageIndex")
            Session.Remove("RecordLock" & strData & "IDTryAndGetLock")
            ' Keys are built from the module name: key "Change" with cell text "17" sets
            ' RecordLockChangeIDTryAndGetLock and RecordLockChangeID to "17", then redirects to
            ' Change.aspx.
            Session.Add("RecordLock" & strData & "IDTryAndGetLock", ModuleName)
            Session.Remove("RecordLock" & strData & "ID")
            Session.Add("RecordLock" & strData & "ID", ModuleName)
            Response.Redirect(strData & ".aspx")
        End If
    End Sub


End Class
