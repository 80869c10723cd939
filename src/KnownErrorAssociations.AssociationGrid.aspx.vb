' Builds the Known Error association view: it lists every association in which the current known
' error takes part, on either side, and offers a picker that copies a clicked record's key into
' the association form. BindData reads the known error ID from session and asks the EasyAccess.biz
' component for matching Association rows. It copies the returned ADODB recordset into a DataSet
' and rebuilds DataGrid1's columns before binding. The Datagrid2 handlers keep that grid's page
' index in session and fill the EAModule/EAModuleID inputs from a clicked row. When
' Session("Tracing") is "False", errors are swallowed and the handlers simply exit.
Imports System
Imports System.Data
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports ADODB

Partial Public Class KnownErrorAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds and binds DataGrid1 from scratch on each call, then sets the paging and count
    ''' labels from the bound rows.
    ''' </summary>
    Sub BindData()
        ' The error trap is armed only when tracing is off, so with tracing on a runtime error
        ' surfaces instead of silently ending the method.
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        'PURPOSE: Show a Table of associations
        Dim StrSQL As String 'Holds the where clause for the association query
        Dim RstCount As Object
        Dim ObjCon As New Recordset
        Dim Obj As Object


        Dim KnownErrorID As Long
        ' CLng raises an error if the session value is missing or not numeric; with tracing off
        ' the method then exits and the grid is left unbound.
        KnownErrorID = CLng(Session("RecordLockKnownErrorID"))

        ' The where clause closes the first query and appends a second Select through a Union. The
        ' first part matches rows where the known error is the primary side and shows the
        ' secondary side, labelled 'Secondary'. The second part matches rows where it is the
        ' associated side and shows the primary side, labelled 'Primary'.
        StrSQL = " (EAModule = 'KnownError' And EAModuleID = " & KnownErrorID & ") "
        StrSQL = StrSQL & " Union "
        ' A Union pairs columns by position, so this Select must keep the same order and C1 to C8
        ' aliases as the field list passed to EAGet; the grid binds by these alias names.
        StrSQL = StrSQL & "Select AssociationID as C1, " _
            & "PrimaryAssociationType as C2, " _
            & "EAModule as C3, " _
            & "EAModuleID as C4, " _
            & " PrimaryDescription as C5, " _
            & "Status as C6, " _
            & "'Modify' as C7, " _
            & "'Primary' as C8, " _
            & "CreateDate " _
            & " from Association where ( AssociatedEAModule = 'KnownError' And AssociatedEAModuleID = " & KnownErrorID & ")"

        ' Session("MaxRows") is passed as the row limit and login type, login ID and session ID go
        ' with the request; the sort string orders by module (C3), then newest CreateDate first.
        RstCount = Session("MaxRows")
        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        With oBiz
            ObjCon = .EAGet("Association", "AssociationID as C1, " _
            & "SecondaryAssociationType as C2, " _
            & "AssociatedEAModule as C3, " _
            & "AssociatedEAModuleID as C4, " _
            & "SecondaryDescription as C5, " _
            & "Status as C6, " _
            & "'Modify' as C7, " _
            & "'Secondary' as C8, " _
            & "CreateDate ", StrSQL, RstCount, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' RecordCount is kept as the total shown after "Of" in the count label, independent of how
        ' many rows the current page shows.
        Obj = ObjCon.RecordCount
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet


        da = New System.Data.OleDb.OleDbDataAdapter
        ds = New DataSet
        ' This OleDbDataAdapter.Fill overload copies the ADODB recordset into a DataTable named
        ' "Results", which becomes ds.Tables(0).
        da.Fill(ds, ObjCon, "Results")

        ' Clearing first stops repeated binds from stacking duplicate columns.
        DataGrid1.Columns.Clear()

        Dim oColumn0 As BoundColumn
        oColumn0 = New BoundColumn
        ' Header captions are looked up in Application state by the session language prefix plus a
        ' phrase.
        oColumn0.HeaderText = Application(Session("Language") & " Association Type")
        oColumn0.DataField = "C2"
        DataGrid1.Columns.Add(oColumn0)

        Dim oColumn2 As ButtonColumn = New ButtonColumn
        oColumn2.HeaderText = Application(Session("Language") & " Module")
        oColumn2.DataTextField = "C3"
        oColumn2.CommandName = "Description_Click"
        oColumn2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(oColumn2)

        Dim oColumn3 As BoundColumn
        oColumn3 = New BoundColumn
        oColumn3.HeaderText = Application(Session("Language") & " ID")
        oColumn3.DataField = "C4"
        DataGrid1.Columns.Add(oColumn3)

        Dim oColumn5 As BoundColumn
        oColumn5 = New BoundColumn
        oColumn5.HeaderText = Application(Session("Language") & " Item Description")
        oColumn5.DataField = "C5"
        DataGrid1.Columns.Add(oColumn5)

        Dim oColumn6 As BoundColumn
        oColumn6 = New BoundColumn
        oColumn6.HeaderText = Application(Session("Language") & " Status")
        oColumn6.DataField = "C6"
        DataGrid1.Columns.Add(oColumn6)

        Dim oColumn4 As BoundColumn
        oColumn4 = New BoundColumn
        oColumn4.HeaderText = Application(Session("Language") & " ID")
        oColumn4.DataField = "C1"
        ' C1 holds AssociationID; it is bound but hidden.
        oColumn4.Visible = False
        DataGrid1.Columns.Add(oColumn4)

        Dim column As ButtonColumn = New ButtonColumn
        column.HeaderText = Application(Session("Language") & " Modify")
        column.DataTextField = "C7"
        column.CommandName = "AssociationID_Click"
        column.ItemStyle.ForeColor = System.Drawing.Color.Blue
        column.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(30)
        DataGrid1.Columns.Add(column)

        Dim oColumn66 As BoundColumn
        oColumn66 = New BoundColumn
        oColumn66.HeaderText = Application(Session("Language") & " Type")
        oColumn66.DataField = "C8"
        ' C8 keeps the Primary/Secondary label in the row but is not displayed.
        oColumn66.Visible = False
        DataGrid1.Columns.Add(oColumn66)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden and only the count label may show text.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' If the stored search criteria start with "1=2", the count label is left blank rather
            ' than showing the not-found message.
            If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then

                NumFoundLabel.Text = ""

            Else

                NumFoundLabel.Text = Application(Session("Language") & "No Associations found for this Known Error.")

            End If

        Else

            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & _
                (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & _
                DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            Dim x As Integer
            Dim y As Integer
            'I know what page I am on and I know that 5 is the number of records per page
            'So I can calculate the first record in the displayed recordset
            x = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            ' x assumes five rows per page. For page index 2, x = 3*5-4 = 11; with 5 items y = 15,
            ' giving "Displaying 11-15 Of N". On a last page of 3 rows, y = 13.
            y = x + (DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & x & "-" & y & " " & Application(Session("Language") & " Of") & " " & Obj
            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If

        ' The adapter is disposed and the business object reference dropped once binding is done.
        da.Dispose()
        oBiz = Nothing


        Exit Sub
' Reached only when the trap is armed; the method exits without telling the user.
MyErrorHandler:

        'Exit this function with out the user being informed
        Exit Sub
    End Sub
    ''' <summary>
    ''' Moves Datagrid2 to the requested page, remembers it, and rebinds through BindData2.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        'PURPOSE: Set the new page index and show the incident

        Datagrid2.CurrentPageIndex = e.NewPageIndex
        ' Removing before adding replaces any earlier value, so the session holds only the latest
        ' page index for this grid.
        Session.Remove("KnownErrorAssociationsDatagrid2PageIndex")
        Session.Add("KnownErrorAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()

        Exit Sub
MyErrorHandler:
        'Exit this function with out the user being informed
    End Sub
    Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If
        ' Only the C1_Click command is handled; other commands fall through and do nothing.
        If e.CommandName = "C1_Click" Then
            'What is the key for the record????
            Dim IncidentID As String
            ' The record key comes from DataKeys at the clicked row's index on the current page,
            ' not from a cell's text.
            IncidentID = CStr(Datagrid2.DataKeys.Item(e.Item.ItemIndex))

            AssociatedEAModule.SelectedIndex = 0
            ' The first entry of AssociatedEAModule is selected and its text overwritten with the
            ' module currently chosen in EAModule. That pairs the copied ID with that module.
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = IncidentID


        End If

        Exit Sub
MyErrorHandler:
        Exit Sub
    End Sub

End Class
