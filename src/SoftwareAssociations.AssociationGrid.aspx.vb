' Shows the associations of the current software record in DataGrid1 and lets the user open, edit
' or pick association rows. BindData queries both directions of the Association table into one
' column layout and rebuilds the grid's columns in a fixed order. The click handlers read cells by
' that position, so the two must stay in step. Handlers pass state to the next page through
' Session keys and then redirect. Datagrid2's paging and selection store their page index in
' Session and rebind through BindData2.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Dispatches on the button column's CommandName; each branch relies on the column positions
    ''' set up in BindData.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "AssociationID_Click" Then
            Dim xAssociationID As String
            xAssociationID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("SoftwareAssociationsPageIndex")
            ' The grid's current page is kept in Session, presumably so it can be restored after
            ' returning from the redirect.
            Session.Add("SoftwareAssociationsPageIndex", DataGrid1.CurrentPageIndex)

            'Remember the current PK in case the user starts drilling down through the associations.

            Session.Remove("RecordLockSoftwareAssociationID")
            ' Cell 5 is the hidden C1 column, the AssociationID, given the order in which BindData
            ' adds columns.
            Session.Add("RecordLockSoftwareAssociationID", e.Item.Cells(5).Text)

            Session.Remove("SoftwareAssociationOrder")
            ' Cell 7 is the hidden C8 column, holding the literal 'Primary' or 'Secondary' from
            ' the query.
            Session.Add("SoftwareAssociationOrder", e.Item.Cells(7).Text)
            Session.Remove("HighlightedSoftwareAssociationID")
            Session.Add("HighlightedSoftwareAssociationID", e.Item.ItemIndex)

            ' Redirect ends this request, so no code after it in this branch runs.
            Response.Redirect("SoftwareAssociations.aspx")

        End If
        ' Reads the key from Datagrid2 at the clicked row's index, so the row index must be valid
        ' for Datagrid2's keys.
        If e.CommandName = "C1_Click" Then
            Dim xEAModuleID As String
            xEAModuleID = Datagrid2.DataKeys(e.Item.ItemIndex)

            Session.Remove("SoftwareAssociationsDatagrid2PageIndex")
            Session.Add("SoftwareAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

            AssociatedEAModule.SelectedIndex = 0
            ' Item 0 is relabelled with the chosen module's text so that selecting index 0 shows
            ' that module.
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text

            AssociatedDescription.Text = EAModule.SelectedItem.Text & " " & e.Item.Cells(1).Text
            EAModuleID.Text = xEAModuleID
            AssociatedID.Text = Session("CurrentSoftware")

            AssociatedDescription.Text = e.Item.Cells(1).Text
            ' Highlights the chosen row in gray and white; the stored index lets later binds find
            ' the same row.
            Datagrid2.SelectedIndex = e.Item.ItemIndex
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White

            PrimaryDescription.Text = Application.Item(Session("Language") & " Software") & " " & Session("CurrentSoftware")

            Session.Remove("SoftwareHighlightedModuleAssociationID")
            Session.Add("SoftwareHighlightedModuleAssociationID", e.Item.ItemIndex)
            ' BindData2 rebinds Datagrid2 after the selection and highlight are set.
            Call BindData2()

        End If

        ' The row's data key is used as the module name and picks both the dirty data to clear and
        ' the target page.
        If e.CommandName = "Description_Click" Then
            Dim xEAModule As String
            xEAModule = DataGrid1.DataKeys(e.Item.ItemIndex)
            Dim xPrimaryID As String
            ' Cell 2 is the C4 column, the ID of the record on the other side of the association.
            xPrimaryID = e.Item.Cells(2).Text

            ' Matches are exact and case-sensitive; a module name not in this list clears nothing
            ' but still redirects below.
            If xEAModule = "Incident" Then
                Dim myIncident As New bizClass
                myIncident.ClearIncidentDirtyData()
                myIncident = Nothing
            End If

            If xEAModule = "Problem" Then
                Dim myProblem As New bizClass
                myProblem.ClearProblemDirtyData()
                myProblem = Nothing
            End If

            If xEAModule = "KnownError" Then
                Dim myKnownError As New bizClass
                myKnownError.ClearKnownErrorDirtyData()
                myKnownError = Nothing
            End If

            If xEAModule = "Change" Then
                Dim myChange As New bizClass
                myChange.ClearChangeDirtyData()
                myChange = Nothing
            End If

            If xEAModule = "Task" Then
                Dim myTask As New bizClass
                myTask.ClearTaskDirtyData()
                myTask = Nothing
            End If

            If xEAModule = "Asset" Then
                Dim myAsset As New bizClass
                myAsset.ClearAssetDirtyData()
                myAsset = Nothing
            End If

            If xEAModule = "Component" Then
                Dim myComponent As New bizClass
                myComponent.ClearComponentDirtyData()
                myComponent = Nothing
            End If


            If xEAModule = "Software" Then
                Dim mySoftware As New bizClass
                mySoftware.ClearSoftwareDirtyData()
                mySoftware = Nothing
            End If

            If xEAModule = "Requisition" Then
                Dim myRequisition As New bizClass
                myRequisition.ClearRequisitionDirtyData()
                myRequisition = Nothing
            End If

            If xEAModule = "PurchaseOrder" Then
                Dim myPurchaseOrder As New bizClass
                myPurchaseOrder.ClearPurchaseOrderDirtyData()
                myPurchaseOrder = Nothing
            End If

            If xEAModule = "Project" Then
                Dim myProject As New bizClass
                myProject.ClearProjectDirtyData()
                myProject = Nothing
            End If


            ' Unlike AssociationID_Click, the page index is dropped here rather than saved.
            Session.Remove("SoftwareAssociationsPageIndex")

            'Try to lock the Primary selected record. Its PK must be in the Session("RecordLockPrimary???ID") variable
            Session.Remove("RecordLock" & xEAModule & "IDTryAndGetLock")
            ' Keys are built from the module name, so "Incident" with ID 42 sets
            ' RecordLockIncidentIDTryAndGetLock and RecordLockIncidentID to 42, then redirects to
            ' Incident.aspx.
            Session.Add("RecordLock" & xEAModule & "IDTryAndGetLock", xPrimaryID)

            'This is the record in the primary ID (Incident, Problem, etc...)
            Session.Remove("RecordLock" & xEAModule & "ID")
            Session.Add("RecordLock" & xEAModule & "ID", xPrimaryID)
            Response.Redirect(xEAModule & ".aspx")

        End If
    End Sub

    ''' <summary>
    ''' Loads the associations for Session("RecordLockSoftwareID") into DataGrid1 and sets the
    ''' paging and count labels.
    ''' </summary>
    Sub BindData()

        ' Errors go to the handler only when Tracing is "False"; otherwise they propagate to the
        ' caller.
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If

        Dim MyRecordset As New ADODB.Recordset


        Dim xSearchCriteriaString As String
        ' The criteria holds a UNION. The first half finds rows where this software is the primary
        ' and shows the associated side as 'Secondary'. The second half finds rows where it is the
        ' associated module and shows the primary side as 'Primary'.
        xSearchCriteriaString = " (EAModule = 'Software' And EAModuleID = " & Session("RecordLockSoftwareID") & ") "
        xSearchCriteriaString = xSearchCriteriaString & " Union "
        ' The aliases C1 to C8 and CreateDate must match the column list passed to EAGet so both
        ' halves line up and the C3, CreateDate sort applies to the union.
        xSearchCriteriaString = xSearchCriteriaString & "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4,  PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, CreateDate  from Association where ( AssociatedEAModule = 'Software' And AssociatedEAModuleID = " & Session("RecordLockSoftwareID") & ")"

        Dim xMaxRows As Object = Session("MaxRows")
        Dim EAHelper As Object
        EAHelper = CreateObject("EasyAccess.biz")

        ' Session MaxRows is passed as the row limit along with the login identity and session ID.
        MyRecordset = EAHelper.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", xSearchCriteriaString, xMaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim x1 As Integer

        With MyRecordset
            ' RecordCount is taken before the fill and becomes the "of" total on the count label.
            x1 = .RecordCount
        End With

        Dim dataAdapter As New OleDb.OleDbDataAdapter
        Dim dataSet As New DataSet
        ' Copies the ADO recordset into a DataSet table named "Results", which is the only table
        ' bound below.
        dataAdapter.Fill(dataSet, MyRecordset, "Results")

        Dim bc As BoundColumn

        ' Columns are rebuilt on every bind. Their order fixes the cell indexes the click handlers
        ' read: 2 is C4, 5 is C1 and 7 is C8.
        DataGrid1.Columns.Clear()

        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " Association Type")
        bc.DataField = "C2"
        DataGrid1.Columns.Add(bc)


        Dim bc2 As ButtonColumn
        bc2 = New ButtonColumn
        bc2.HeaderText = Application.Item(Session("Language") & " Module")
        bc2.DataTextField = "C3"
        bc2.CommandName = "Description_Click"
        bc2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(bc2)


        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " ID")
        bc.DataField = "C4"
        DataGrid1.Columns.Add(bc)

        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " Item Description")
        bc.DataField = "C5"
        DataGrid1.Columns.Add(bc)

        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " Status")
        bc.DataField = "C6"
        DataGrid1.Columns.Add(bc)


        ' Hidden, but its cell still carries the AssociationID that AssociationID_Click reads.
        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " ID")
        bc.DataField = "C1"
        bc.Visible = False
        DataGrid1.Columns.Add(bc)


        bc2 = New ButtonColumn
        bc2.HeaderText = Application.Item(Session("Language") & " Modify")
        bc2.DataTextField = "C7"
        bc2.CommandName = "AssociationID_Click"
        bc2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        bc2.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(bc2)


        ' Hidden Primary/Secondary marker read as cell 7 on Modify.
        bc = New BoundColumn
        bc.HeaderText = Application.Item(Session("Language") & " Type")
        bc.DataField = "C8"
        bc.Visible = False
        DataGrid1.Columns.Add(bc)

        DataGrid1.DataSource = dataSet.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A search criteria string beginning "1=2" gives an empty label instead of a "none
            ' found" message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Associations found")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & CType((DataGrid1.CurrentPageIndex + 1), Integer) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True



            Dim RowRead As Integer
            Dim LastRowRead As Integer

            ' Assumes five rows per page; for page index 2 with 5 items, RowRead is 3*5-4=11 and
            ' LastRowRead is 15, giving "11-15 of x1".
            RowRead = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            LastRowRead = RowRead + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & RowRead & "-" & LastRowRead & " " & Application.Item(Session("Language") & " Of") & " " & x1

            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If
        ' The adapter is disposed and the recordset closed only if still open; the helper
        ' reference is released.
        dataAdapter.Dispose()
        If MyRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then MyRecordset.Close()
        EAHelper = Nothing

        Exit Sub
' After cleanup the sub returns quietly, leaving the grid and labels as they were before the
' failure.
MyErrorHandler:
        If Not dataAdapter Is Nothing Then dataAdapter.Dispose()
        If Not MyRecordset Is Nothing AndAlso MyRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then MyRecordset.Close()
    End Sub

    ''' <summary>
    ''' Stores the new page index in Session before rebinding, so a later bind starts on the same
    ''' page.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex

        Session.Remove("SoftwareAssociationsDatagrid2PageIndex")
        Session.Add("SoftwareAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)

        BindData2()
    End Sub

    ''' <summary>
    ''' Only fills in the module selection and EAModuleID from the clicked row; unlike the DataGrid1
    ''' branch, it does not highlight or rebind.
    ''' </summary>
    Sub Datagrid2_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "C1_Click" Then
            Dim xEAModuleID As String
            xEAModuleID = Datagrid2.DataKeys(e.Item.ItemIndex)

            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = xEAModuleID

        End If
    End Sub


End Class
