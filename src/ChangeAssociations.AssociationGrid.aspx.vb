' Lists the associations that link the current change record to other records, and lets the user
' open a linked record, pick a row to edit, or choose an item from a second grid to fill in the
' association fields. BindData builds a two-sided union filter from the change ID in session,
' fetches rows through a late-bound business object, rebuilds DataGrid1's columns and binds them.
' The click handlers read cells by position from those columns, store page indexes, highlighted
' rows and record-lock keys in Session, then redirect or rebind Datagrid2 through BindData2. When
' Session("Tracing") is "False", any error jumps to the handler's closing label and the rest of
' the handler is silently skipped.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles commands from DataGrid1's button columns, which BindData creates with the command
    ''' names "AssociationID_Click" (Modify) and "Description_Click" (Module); a "C1_Click" branch
    ''' is also checked and reads from Datagrid2.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' The error trap is set only when tracing is "False", so with tracing on, errors propagate
        ' instead of being swallowed.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If e.CommandName = "AssociationID_Click" Then
            Dim ID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            ' Each Remove/Add pair leaves exactly one value under the key before the redirect.
            Session.Remove("ChangeAssociationsPageIndex")
            Session.Add("ChangeAssociationsPageIndex", DataGrid1.CurrentPageIndex)
            Session.Remove("RecordLockChangeAssociationID")
            'Add that we want to highlight the row that we click on
            Session.Add("RecordLockChangeAssociationID", e.Item.Cells(5).Text)
            Session.Remove("HighlightedChangeAssociationID")
            Session.Add("HighlightedChangeAssociationID", e.Item.ItemIndex)

            Session.Remove("ChangeAssociationOrder")
            ' Cells(7) is the hidden C8 column, holding "Primary" or "Secondary" depending on
            ' which half of BindData's union produced the row.
            Session.Add("ChangeAssociationOrder", e.Item.Cells(7).Text)

            ' Response.Redirect ends the current response, so nothing after this branch runs for
            ' this command.
            Response.Redirect("ChangeAssociations.aspx")
        End If
        ' DataKeys and CurrentPageIndex come from Datagrid2 here, while the row index comes from
        ' the event's item.
        If e.CommandName = "C1_Click" Then
            Dim ID As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("ChangeAssociationsDatagrid2PageIndex")
            Session.Add("ChangeAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)


            Me.AssociatedEAModule.SelectedIndex = 0
            ' Item 0 of AssociatedEAModule is relabelled with the module chosen in EAModule and
            ' then selected, so the dropdown shows that module whatever item 0 held before.
            Me.AssociatedEAModule.Items(0).Text = Me.EAModule.SelectedItem.Text
            Me.AssociatedDescription.Text = Me.EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            Me.EAModuleID.Text = ID
            ' AssociatedID comes from Session("CurrentChange"); if that key is absent, the label
            ' receives no change number.
            Me.AssociatedID.Text = Session("CurrentChange") 'Possible Error Source
            Me.AssociatedDescription.Text = e.Item.Cells(1).Text

            'highlight the row that we click on
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            ' SelectedItem exists only after SelectedIndex is set on the line above, so these two
            ' colour lines must stay after it.
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White

            ' Falls back to a generated caption: with CurrentChange = 42 and no ChangeSummary, the
            ' label reads "Change 42".
            If Not IsNothing(Session("ChangeSummary")) Then
                Me.PrimaryDescription.Text = Session("ChangeSummary")
            Else
                Me.PrimaryDescription.Text = "Change " & Session("CurrentChange")
            End If

            Session.Remove("ChangeHighlightedModuleAssociationID")
            Session.Add("ChangeHighlightedModuleAssociationID", e.Item.ItemIndex)

            ' Rebinding Datagrid2 after storing its page index and highlighted row lets BindData2
            ' draw the grid with the same page and selection.
            Me.BindData2()

        End If
        If e.CommandName = "Description_Click" Then

            ' The row's data key is treated as a module name such as "Problem", and Cells(2) is
            ' the C4 column, the ID of the linked record in that module.
            Dim ModuleBeingSearched As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Dim ModuleIdentifier As String = CStr(e.Item.Cells(2).Text)


            'clear dirty data.
            If ModuleBeingSearched = "Incident" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearIncidentDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Problem" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearProblemDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "KnownError" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearKnownErrorDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Change" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearChangeDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Task" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearTaskDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Asset" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearAssetDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Component" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearComponentDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Software" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearSoftwareDirtyData()
                objClearDirtyData = Nothing
            End If

            If ModuleBeingSearched = "Requisition" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearRequisitionDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "PurchaseOrder" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearPurchaseOrderDirtyData()
                objClearDirtyData = Nothing
            End If
            If ModuleBeingSearched = "Project" Then
                Dim objClearDirtyData As New bizClass
                objClearDirtyData.ClearProjectDirtyData()
                objClearDirtyData = Nothing
            End If

            ' For module "Problem" with ID 17, both RecordLockProblemIDTryAndGetLock and
            ' RecordLockProblemID become "17", and the browser goes to Problem.aspx.
            Session.Remove("ChangeAssociationsPageIndex")
            Session.Remove("RecordLock" & ModuleBeingSearched & "IDTryAndGetLock")
            Session.Add("RecordLock" & ModuleBeingSearched & "IDTryAndGetLock", ModuleIdentifier)
            Session.Remove("RecordLock" & ModuleBeingSearched & "ID")
            Session.Add("RecordLock" & ModuleBeingSearched & "ID", ModuleIdentifier)
            Response.Redirect(ModuleBeingSearched & ".aspx")
        End If

' Reached both after an error and at the normal end of the method; it does nothing.
errorhandler:
    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid1 from scratch on every call: query, column layout, binding and the paging
    ''' labels.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Dim DS As New DataSet
        Dim MyField As BoundColumn
        Dim ButtonField As ButtonColumn
        Dim MySecondField As BoundColumn
        Dim ButtonSecondField As ButtonColumn
        Dim TotalRows
        Dim bizObject, MaxRows
        Dim SQLStatement As String
        Dim FirstRowNumberOnPage, LastRowNumberOnPage As Integer
        Dim MyThirdField As BoundColumn
        ' A session value that is not an integer makes Long.Parse throw, which ends BindData
        ' before the grid is touched when tracing is "False".
        Dim ChangeID As Long = Long.Parse(CStr(Session("RecordLockChangeID")), System.Globalization.CultureInfo.InvariantCulture)
        ' The filter begins as a condition and then has a whole second SELECT appended after
        ' UNION, so the string passed to EAGet carries the other half of the union; only the
        ' parsed number's digits are concatenated in.
        SQLStatement = " (EAModule = 'Change' And EAModuleID = " & ChangeID.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") "
        SQLStatement = SQLStatement & " Union "
        ' This half finds rows where the change is the associated side and reports the primary
        ' fields labelled 'Primary'; EAGet's own column list reports the secondary fields labelled
        ' 'Secondary'. Both lists have nine columns in the same order, as UNION requires.
        SQLStatement = SQLStatement & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
       " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate " & _
       " from Association where ( AssociatedEAModule = 'Change' And AssociatedEAModuleID = " & ChangeID.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"


        MaxRows = Session("MaxRows")
        bizObject = CreateObject("BizClass.NET")
        ' Results are ordered by module (C3) and then newest CreateDate first; MaxRows from
        ' session is passed through as the row limit.
        DS = bizObject.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", SQLStatement, MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        TotalRows = DS.Tables(0).Rows.Count()
        'Custom Table
        DataGrid1.Columns.Clear()

        'Association Type
        MyField = New BoundColumn
        ' Header captions are looked up in Application state under the session's language followed
        ' by the caption text, for example the language plus " Association Type".
        MyField.HeaderText = Application(Session("Language") & " Association Type")
        MyField.DataField = "C2"
        DataGrid1.Columns.Add(MyField)
        'Item Module
        ButtonField = New ButtonColumn
        ButtonField.HeaderText = Application(Session("Language") & " Module")
        ButtonField.DataTextField = "C3"
        ButtonField.CommandName = "Description_Click"
        ButtonField.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonField)
        'Item Module ID
        MyThirdField = New BoundColumn
        MyThirdField.HeaderText = Application(Session("Language") & " ID")
        MyThirdField.DataField = "C4"
        DataGrid1.Columns.Add(MyThirdField)
        'Item Description
        MySecondField = New BoundColumn
        MySecondField.HeaderText = Application(Session("Language") & " Item Description")
        MySecondField.DataField = "C5"
        DataGrid1.Columns.Add(MySecondField)

        'Item Status
        MySecondField = New BoundColumn
        MySecondField.HeaderText = Application(Session("Language") & " Status")
        MySecondField.DataField = "C6"
        DataGrid1.Columns.Add(MySecondField)
        'ID
        MyField = New BoundColumn
        MyField.HeaderText = Application(Session("Language") & " ID")
        MyField.DataField = "C1"
        MyField.Visible = False
        DataGrid1.Columns.Add(MyField)
        'Modify
        ButtonSecondField = New ButtonColumn
        ButtonSecondField.HeaderText = Application(Session("Language") & " Modify")
        ButtonSecondField.DataTextField = "C7"
        ButtonSecondField.CommandName = "AssociationID_Click"
        ButtonSecondField.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonSecondField)

        'Type
        MyField = New BoundColumn
        MyField.HeaderText = Application(Session("Language") & " Type")
        MyField.DataField = "C8"
        MyField.Visible = False
        DataGrid1.Columns.Add(MyField)

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()


        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            'should we show that no records were found?  If they have clicked on the asset history button, we should
            'probably not show that no associations were found, but if they have clicked the actual Change search,
            ' then we want to show that there are no Changes found
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this Change.")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If


        Else
            'Populate the labels, behind the scenes.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            ' Assumes five rows per page: on page index 2, the first row is (3*5)-4 = 11, and with
            ' 3 items shown the last is 13, giving "11-13 Of" TotalRows.
            FirstRowNumberOnPage = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            LastRowNumberOnPage = FirstRowNumberOnPage + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & FirstRowNumberOnPage & "-" & LastRowNumberOnPage & " " & Application(Session("Language") & " Of") & " " & TotalRows
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If




        ' Disposes the DataSet after binding; the grid keeps what it rendered from DS.Tables(0).
        DS.Dispose()
        bizObject = Nothing
errorhandler:
    End Sub


    ''' <summary>
    ''' Stores the new page index in session before rebinding, so a later C1_Click or reload reads
    ''' the same value.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ChangeAssociationsDatagrid2PageIndex")
        Session.Add("ChangeAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

        Me.BindData2()

errorhandler:
    End Sub

    ''' <summary>
    ''' Does a smaller version of DataGrid1_Click's C1_Click branch: it fills the module fields but
    ''' sets no highlight, description or session state and does not rebind.
    ''' </summary>
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        If e.CommandName = "C1_Click" Then
            Dim ID As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            'we can borrow from the pick on the datagrid1 control
            Me.AssociatedEAModule.SelectedIndex = 0
            Me.AssociatedEAModule.Items(0).Text = Me.EAModule.SelectedItem.Text
            Me.EAModuleID.Text = ID
        End If

errorhandler:
    End Sub


End Class
