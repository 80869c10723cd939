' Code-behind for a page listing the association records that link the current asset, in either
' direction, to items in other modules, and letting the user move to related pages. BindData
' builds DataGrid1 from the Association data through a late-bound business object, and the grid's
' command handlers read cells by position, so they depend on the column order BindData creates.
' Selections and page positions are kept in Session keys that the page reads again after each
' redirect. The navigation handlers call SaveDirtyData before leaving, and most members share one
' error pattern: errors go to HandleErr unless Session("Tracing") is "False".
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' When Session("Tracing") is "False", the next line switches error trapping off, so
        ' runtime errors are raised normally instead of reaching HandleErr with this method's tag.
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' The session is abandoned without calling SaveDirtyData, unlike the other navigation
        ' handlers.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:Logout_Click", Err)
    End Sub

    Public Function GetServerTime() As Date
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Dim obj
        ' Late-bound COM object created by ProgID, so member calls are resolved at run time; if
        ' the handler catches an error, the function returns the default Date value.
        obj = CreateObject("EasyAccess.biz")
        GetServerTime = obj.GetServerTime()
        obj = Nothing
        Exit Function
ErrorHandler:
        Call HandleErr("AssetAssociations:GetServerTime", Err)
    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' Runs before the redirect so SaveDirtyData is called while the current page state is
        ' still present; the same order appears in every navigation handler below.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:MainConsole_Click", Err)
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:SearchButton_Click", Err)
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:Attachments_Click", Err)
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:Audit_Click", Err)
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:ChangeSettings_Click", Err)
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new page index is stored in Session so the position can be restored, and the
        ' highlighted row is cleared because its row index would refer to a different record on
        ' another page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AssetAssociationsPageIndex")
        Session.Add("AssetAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedAssetAssociationID")

        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim ModuleName As String
        Dim AssociationID1 As String
        Dim AssociatedEAModuleID1 As String

        ' Modify link: the row's association ID comes from hidden column 5 and its Primary or
        ' Secondary side from hidden column 7, both placed there by BindData. The page then
        ' redirects to itself so the next request can pick up these Session values.
        If e.CommandName = "AssociationID_Click" Then
            ' The row's data key is read as a module name.
            ModuleName = DataGrid1.DataKeys(e.Item.ItemIndex)
            AssociationID1 = e.Item.Cells(5).Text
            Session.Remove("AssetAssociationsPageIndex")
            Session.Add("AssetAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockAssetAssociationID")
            Session.Add("RecordLockAssetAssociationID", AssociationID1)
            Session.Remove("AssetAssociationOrder")
            Session.Add("AssetAssociationOrder", e.Item.Cells(7).Text)
            Session.Remove("HighlightedAssetAssociationID")
            Session.Add("HighlightedAssetAssociationID", e.Item.ItemIndex)
            Response.Redirect("AssetAssociations.aspx")
        End If

        If e.CommandName = "C1_Click" Then
            ' Reads the key from Datagrid2 using the row index of the clicked item, then fills the
            ' association entry controls from the selected EAModule and the current asset.
            AssociatedEAModuleID1 = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("AssetAssociationsDatagrid2PageIndex")
            Session.Add("AssetAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = AssociatedEAModuleID1
            AssociatedID.Text = Session("CurrentAsset")
            AssociatedDescription.Text = e.Item.Cells(1).Text
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
            PrimaryDescription.Text = "Asset " & Session("CurrentAsset")
            Session.Remove("AssetHighlightedModuleAssociationID")
            Session.Add("AssetHighlightedModuleAssociationID", e.Item.ItemIndex)
            BindData2()

        End If

        ' Module link: clears any pending edit state for the target module through bizClass, then
        ' records the item ID as both the lock and try-lock value and opens that module's page.
        ' For example, ModuleName "Change" with cell text 42 sets RecordLockChangeIDTryAndGetLock
        ' and RecordLockChangeID to 42 and redirects to Change.aspx.
        If e.CommandName = "Description_Click" Then

            'make sure dirty data is cleared
            ModuleName = DataGrid1.DataKeys(e.Item.ItemIndex)

            ' Column 2 holds the C4 field, the ID of the item on the other side of the
            ' association.
            Dim ModuleID1 As String = e.Item.Cells(2).Text
            If ModuleName = "Incident" Then
                Dim obj1 As New bizClass
                obj1.ClearIncidentDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Problem" Then
                Dim obj1 As New bizClass
                obj1.ClearProblemDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "KnownError" Then
                Dim obj1 As New bizClass
                obj1.ClearKnownErrorDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Change" Then
                Dim obj1 As New bizClass
                obj1.ClearChangeDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Task" Then
                Dim obj1 As New bizClass
                obj1.ClearTaskDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Asset" Then
                Dim obj1 As New bizClass
                obj1.ClearAssetDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Component" Then
                Dim obj1 As New bizClass
                obj1.ClearComponentDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Software" Then
                Dim obj1 As New bizClass
                obj1.ClearSoftwareDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Requisition" Then
                Dim obj1 As New bizClass
                obj1.ClearRequisitionDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "PurchaseOrder" Then
                Dim obj1 As New bizClass
                obj1.ClearPurchaseOrderDirtyData()
                obj1 = Nothing
            End If
            If ModuleName = "Project" Then
                Dim obj1 As New bizClass
                obj1.ClearProjectDirtyData()
                obj1 = Nothing
            End If
            ' A module name with no matching branch above skips the clearing step but still gets
            ' the Session keys and the redirect.
            Session.Remove("AssetAssociationsPageIndex")
            Session.Remove("RecordLock" & ModuleName & "IDTryAndGetLock")
            Session.Add("RecordLock" & ModuleName & "IDTryAndGetLock", ModuleID1)
            Session.Remove("RecordLock" & ModuleName & "ID")
            Session.Add("RecordLock" & ModuleName & "ID", ModuleID1)
            Response.Redirect(ModuleName & ".aspx")
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid1 from scratch on each call: queries the associations, recreates every
    ''' column, binds, then sets the paging and count labels.
    ''' </summary>
    Public Sub BindData()
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Dim MyDataSet As New DataSet
        Dim SearchString As String
        Dim C1 As New System.Web.UI.WebControls.BoundColumn
        Dim C2 As New System.Web.UI.WebControls.ButtonColumn
        Dim C3 As New System.Web.UI.WebControls.BoundColumn
        Dim C4 As New System.Web.UI.WebControls.ButtonColumn
        Dim NumPerPage
        Dim obj
        Dim C5 As New System.Web.UI.WebControls.BoundColumn
        Dim AssetID As Long

        ' The asset ID is converted to Long and joined into the filter text as a number.
        AssetID = CLng(Session("RecordLockAssetID"))
        ' The filter passed to EAGet carries a Union, so one result set holds rows where the asset
        ' is the primary side, labelled 'Secondary' and showing the associated module, plus rows
        ' where the asset is the associated side, labelled 'Primary' and showing the primary
        ' module. Both selects alias their columns as C1 to C8 so they line up.
        SearchString = " (EAModule = 'Asset' And EAModuleID = " & AssetID & ") "
        SearchString = SearchString & " Union "
        SearchString = SearchString & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
        " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate  from Association where " & _
        "( AssociatedEAModule = 'Asset' And AssociatedEAModuleID = " & AssetID & ")"

        ' MaxRows from Session is passed to EAGet.
        NumPerPage = Session("MaxRows")
        obj = CreateObject("BizClass.NET")
        ' The select list, filter, row count, sort "C3, CreateDate Desc" and the caller's login
        ' type, login ID and session ID are all handed to EAGet.
        MyDataSet = obj.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, " & _
         "SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", SearchString, NumPerPage, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Counts every row returned, not just the rows on the current page, and is shown as the
        ' total below.
        Dim NumFound As Integer = MyDataSet.Tables(0).Rows.Count
        ' Columns are cleared before being added again so repeated binds do not stack duplicate
        ' columns. The resulting cell order is: 0 type, 1 module link, 2 item ID, 3 description, 4
        ' status, 5 hidden association ID, 6 Modify link, 7 hidden Primary or Secondary.
        ' DataGrid1_Click depends on this order.
        DataGrid1.Columns.Clear()

        C1 = New System.Web.UI.WebControls.BoundColumn
        ' Header texts come from Application entries keyed by the session language followed by the
        ' English label.
        C1.HeaderText = Application(Session("Language") & " Association Type")
        C1.DataField = "C2"
        DataGrid1.Columns.Add(C1)

        C2 = New System.Web.UI.WebControls.ButtonColumn
        C2.HeaderText = Application(Session("Language") & " Module")
        C2.DataTextField = "C3"
        C2.CommandName = "Description_Click"
        C2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(C2)

        C5 = New System.Web.UI.WebControls.BoundColumn
        C5.HeaderText = Application(Session("Language") & " ID")
        C5.DataField = "C4"
        DataGrid1.Columns.Add(C5)

        C3 = New System.Web.UI.WebControls.BoundColumn
        C3.HeaderText = Application(Session("Language") & " Item Description")
        C3.DataField = "C5"
        DataGrid1.Columns.Add(C3)

        C3 = New System.Web.UI.WebControls.BoundColumn
        C3.HeaderText = Application(Session("Language") & " Status")
        C3.DataField = "C6"
        DataGrid1.Columns.Add(C3)

        C1 = New System.Web.UI.WebControls.BoundColumn
        C1.HeaderText = Application(Session("Language") & " ID")
        C1.DataField = "C1"
        ' Hidden, but the column is still bound, so its cell text remains readable in
        ' DataGrid1_Click.
        C1.Visible = False
        DataGrid1.Columns.Add(C1)

        C4 = New System.Web.UI.WebControls.ButtonColumn
        C4.HeaderText = Application(Session("Language") & " Modify")
        C4.DataTextField = "C7"
        ' The command name must match the string tested in DataGrid1_Click.
        C4.CommandName = "AssociationID_Click"
        C4.ItemStyle.ForeColor = System.Drawing.Color.Blue
        C4.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)

        DataGrid1.Columns.Add(C4)

        Dim C41 As New System.Web.UI.WebControls.BoundColumn

        C41.HeaderText = Application(Session("Language") & " Type")
        C41.DataField = "C8"
        C41.Visible = False
        DataGrid1.Columns.Add(C41)

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. The empty message is suppressed when
        ' the stored search criteria start with "1=2".
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False

            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this Asset.")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

        Else
            ' Page numbers are shown one-based, so CurrentPageIndex 0 appears as page 1 of
            ' PageCount.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & _
                DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            ' The range is computed with five rows per page: page index 2 holding 5 items gives 15
            ' - 4 = 11 as the first number and 11 + 5 - 1 = 15 as the last, shown as 11-15 of
            ' NumFound.
            Dim FirstItemNum As Integer = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            Dim LastItemNum As Integer = FirstItemNum + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & _
                FirstItemNum & "-" & LastItemNum & " " & Application(Session("Language") & " Of") & " " & NumFound
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        MyDataSet.Dispose()

        obj = Nothing
        Return
ErrorHandler:
        Call HandleErr("AssetAssociations:BindData", Err)
    End Sub

    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        ' Saves the second grid's page index under its own Session key, separate from DataGrid1's,
        ' then rebinds through BindData2.
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AssetAssociationsDatagrid2PageIndex")
        Session.Add("AssetAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()
    End Sub

    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim AssociatedEAModuleID1 As String

        ' Fills only the module selector and module ID from the clicked row's data key. The
        ' C1_Click branch in DataGrid1_Click also sets the description fields and the row
        ' highlight.
        If e.CommandName = "C1_Click" Then
            AssociatedEAModuleID1 = Datagrid2.DataKeys(e.Item.ItemIndex)

            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = AssociatedEAModuleID1

        End If

    End Sub

End Class
