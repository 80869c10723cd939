' Code-behind for a page that links the current purchase order to records from other modules and
' lets the user open those linked records. Translate sets each caption from an Application-level
' string table using the session language. The navigation handlers call SaveDirtyData before
' leaving the page. DataGrid1_Click handles three row commands: picking an existing association,
' picking a candidate record in Datagrid2, and opening the associated record's page. Handlers pass
' state through Session keys such as page indexes, highlighted rows and record-lock IDs, which
' later requests read back. In several methods, when Session("Tracing") is the string "False", a
' runtime error jumps to the label at the method's end and skips the remaining steps.
Partial Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    Private Sub Translate()
        ' When tracing is off, a failing lookup jumps to TranslateError, so captions after the
        ' failing one keep their design-time text; otherwise the error is raised normally.
        If Session("Tracing") = "False" Then On Error GoTo TranslateError
        ' Each key is the language name, a space and the English caption: a session language of
        ' "French" looks up "French Search".
        SearchButton.Text = Application.Item(CStr(Session("Language")) & " Search")
        Change.Text = Application.Item(CStr(Session("Language")) & " Purchase Orders")
        Schedule.Text = Application.Item(CStr(Session("Language")) & " Line Items")
        Whiteboard.Text = Application.Item(CStr(Session("Language")) & " Attachments")
        Associations.Text = Application.Item(CStr(Session("Language")) & " Associations")
        MainConsole.Text = Application.Item(CStr(Session("Language")) & " Main Console")
        Linkbutton4.Text = Application.Item(CStr(Session("Language")) & " Requisition Console")
        HelpLink.Text = Application.Item(CStr(Session("Language")) & " Help")
        LinkButton2.Text = Application.Item(CStr(Session("Language")) & " My Purchase Orders")
        LinkButton1.Text = Application.Item(CStr(Session("Language")) & " My Pending POs")
        ChangeSettings.Text = Application.Item(CStr(Session("Language")) & " Change My Profile")
        ChangePassword.Text = Application.Item(CStr(Session("Language")) & " Change My Password")
        Logout.Text = Application.Item(CStr(Session("Language")) & " Logout")
        CurrentAssocationsLabel.Text = Application.Item(CStr(Session("Language")) & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(CStr(Session("Language")) & " Details")
        AssociationTypeLabel.Text = Application.Item(CStr(Session("Language")) & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(CStr(Session("Language")) & " Associated To")
        Label1.Text = Application.Item(CStr(Session("Language")) & " Item Description")
        StatusLabel.Text = Application.Item(CStr(Session("Language")) & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(CStr(Session("Language")) & " Description")
        Label2.Text = Application.Item(CStr(Session("Language")) & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(CStr(Session("Language")) & " Search Criteria")
        SearchCriteriaLabel.Text = Application.Item(CStr(Session("Language")) & " Search Criteria")
        ModuleLabel.Text = Application.Item(CStr(Session("Language")) & " Module")
        Label3.Text = Application.Item(CStr(Session("Language")) & " Select Criteria")
        Search.Text = Application.Item(CStr(Session("Language")) & " Search")
        AddAssociation.Text = Application.Item(CStr(Session("Language")) & " Add Association")
        DeleteAssociation.Text = Application.Item(CStr(Session("Language")) & " Delete Association")
        Yes.Text = Application.Item(CStr(Session("Language")) & " Yes")
        No.Text = Application.Item(CStr(Session("Language")) & " No")
        SaveCriteria.Text = Application.Item(CStr(Session("Language")) & " Save Criteria")
        DeletePreSavedCriteria.Text = Application.Item(CStr(Session("Language")) & " Delete Criteria")
        DeleteCriteriaNo.Text = Application.Item(CStr(Session("Language")) & " No")
        DeleteCriteriaYes.Text = Application.Item(CStr(Session("Language")) & " Yes")
        ClearAssociation.Text = Application.Item(CStr(Session("Language")) & " Clear")
TranslateError:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Abandoning the session discards every Session key this page sets, including page indexes
        ' and record locks.
        If Session("Tracing") = "False" Then On Error GoTo LogoutError

        Session.Abandon()
        Response.Redirect("Login.aspx")
LogoutError:
    End Sub

    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo TracingError

        ' The business object is created late-bound from its ProgID, so GetServerTime is resolved
        ' only at run time.
        Dim objBiz = CreateObject("EasyAccess.biz")
        GetServerTime = objBiz.GetServerTime
        objBiz = Nothing

' If creation or the call fails with tracing off, the function returns the default Date value,
' because its result was never assigned.
TracingError:

    End Function

    ''' <summary>
    ''' SaveDirtyData must come first because Response.Redirect ends the current response, so no
    ''' statement after it runs.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("PurchaseOrder.aspx")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The target page comes from Session("ConsolePage"), so the user returns to whichever
        ' console was stored there.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Remove followed by Add overwrites the stored page index, so later requests can reopen
        ' the grid on the same page.
        Session.Remove("PurchaseOrderAssociationsPageIndex")
        Session.Add("PurchaseOrderAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        ' BindData runs after CurrentPageIndex changes so the grid rebinds and shows the new
        ' page's rows.
        BindData()
    End Sub

    ''' <summary>
    ''' One handler serves both grids, chosen by CommandName; the three If blocks are independent,
    ''' and the first and third end with a redirect.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim Key As String
        Dim DescriptionValue As String

        ' Selecting an association stores its lock ID from cell 5, its row index and its order
        ' from cell 7, then reloads this page so the new request can read those values.
        If e.CommandName = "AssociationID_Click" Then
            Key = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("PurchaseOrderAssociationsPageIndex")
            Session.Add("PurchaseOrderAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            'insert this sort and column in Session so that therecord can be easily found again
            Session.Remove("RecordLockPurchaseOrderAssociationID")
            Session.Add("RecordLockPurchaseOrderAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedPurchaseOrderAssociationID")
            Session.Add("HighlightedPurchaseOrderAssociationID", e.Item.ItemIndex)
            Session.Remove("PurchaseOrderAssociationOrder")
            Session.Add("PurchaseOrderAssociationOrder", e.Item.Cells(7).Text)
            Response.Redirect("PurchaseOrderAssociations.aspx")
        End If

        ' Choosing a row in Datagrid2 fills the add-association fields with the chosen record's
        ' key, the current purchase order and the text in cell 1.
        If e.CommandName = "C1_Click" Then
            Key = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("PurchaseOrderAssociationsDatagrid2PageIndex")
            Session.Add("PurchaseOrderAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            ' Item 0 of the module list is selected and relabelled with the module name currently
            ' chosen in EAModule.
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items.Item(0).Text = EAModule.SelectedItem.Text
            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = Key
            AssociatedID.Text = Session("CurrentPurchaseOrder")
            ' This second assignment replaces the earlier one, so the description ends up as cell
            ' 1 text alone.
            AssociatedDescription.Text = e.Item.Cells(1).Text
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            ' Gray and white are set directly on the selected row to mark the picked record.
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White

            If IsNothing(Session("PurchaseOrderSummary")) = False Then
                PrimaryDescription.Text = Session("PurchaseOrderSummary")
            Else
                ' With no stored summary, the text falls back to the prefix and the number, for
                ' example "PurchaseOrder 42".
                PrimaryDescription.Text = "PurchaseOrder " & Session("CurrentPurchaseOrder")
            End If
            Session.Remove("PurchaseOrderHighlightedModuleAssociationID")
            ' The highlighted row index is kept in session for later requests, and BindData2 then
            ' refreshes the bound data.
            Session.Add("PurchaseOrderHighlightedModuleAssociationID", e.Item.ItemIndex)
            BindData2()
        End If

        If e.CommandName = "Description_Click" Then
            'retrieve associated data from datagrid
            Key = DataGrid1.DataKeys(e.Item.ItemIndex)
            DescriptionValue = e.Item.Cells(2).Text
            'open the screen of the associated record and clear any Dirty Data on that screen
            If Key = "Incident" Then
                Dim biz As New bizClass
                biz.ClearIncidentDirtyData()
                biz = Nothing
            End If
            If Key = "Problem" Then
                Dim biz As New bizClass
                biz.ClearProblemDirtyData()
                biz = Nothing
            End If
            If Key = "KnownError" Then
                Dim biz As New bizClass
                biz.ClearKnownErrorDirtyData()
                biz = Nothing
            End If
            If Key = "Change" Then
                Dim biz As New bizClass
                biz.ClearChangeDirtyData()
                biz = Nothing
            End If
            If Key = "Task" Then
                Dim biz As New bizClass
                biz.ClearTaskDirtyData()
                biz = Nothing
            End If
            If Key = "Asset" Then
                Dim biz As New bizClass
                biz.ClearAssetDirtyData()
                biz = Nothing
            End If
            If Key = "Component" Then
                Dim biz As New bizClass
                biz.ClearComponentDirtyData()
                biz = Nothing
            End If
            If Key = "Software" Then
                Dim biz As New bizClass
                biz.ClearSoftwareDirtyData()
                biz = Nothing
            End If
            If Key = "Requisition" Then
                Dim biz As New bizClass
                biz.ClearRequisitionDirtyData()
                biz = Nothing
            End If
            If Key = "PurchaseOrder" Then
                Dim biz As New bizClass
                biz.ClearPurchaseOrderDirtyData()
                biz = Nothing
            End If
            If Key = "Project" Then
                Dim biz As New bizClass
                biz.ClearProjectDirtyData()
                biz = Nothing
            End If
            Session.Remove("PurchaseOrderAssociationsPageIndex")
            ' For Key "Problem" and cell text "17", both RecordLockProblemIDTryAndGetLock and
            ' RecordLockProblemID become "17" before the browser goes to Problem.aspx.
            Session.Remove("RecordLock" & Key & "IDTryAndGetLock")
            Session.Add("RecordLock" & Key & "IDTryAndGetLock", DescriptionValue)
            Session.Remove("RecordLock" & Key & "ID")
            Session.Add("RecordLock" & Key & "ID", DescriptionValue)
            ' The page name is built from the key, so each module key must match an existing page
            ' name.
            Response.Redirect(Key & ".aspx")
        End If
    End Sub

End Class
