' Fills DataGrid1 with every association linking the current knowledge base record, read from
' Session("RecordLockKBID"), to another module, whichever side of the association the record is
' on. BindData sends one UNION query through the EasyAccess.biz object's EAGet, loads the returned
' ADODB recordset into a DataSet, rebuilds the grid columns in code, binds, then sets the page and
' count labels. The Datagrid2 handlers keep that grid's page index in Session before rebinding it,
' and copy a clicked row's key into EAModuleID.
Imports System.Drawing.Color
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports ADODB
Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    Public Sub BindData()

        ' When tracing is off, any runtime error jumps to the empty trap label and the sub simply
        ' ends; with tracing on, errors are raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo trap
        End If

        Dim RS As New ADODB.Recordset
        Dim EAObject
        Dim DA As OleDbDataAdapter
        Dim DS As DataSet
        Dim btnColumn1 As ButtonColumn
        Dim btnColumn2 As ButtonColumn
        Dim crtColumn1 As BoundColumn
        Dim crtColumn2 As BoundColumn
        Dim crtColumn3 As BoundColumn
        Dim RecordCount, MaxRows
        Dim HighBounds, LowBounds As Integer
        Dim WherePart As String
        Dim KBID As Long
        KBID = CLng(Session("RecordLockKBID"))
        ' The first half matches rows where the knowledge base is the primary module. A second
        ' SELECT, joined by UNION, matches rows where it is the associated module. Both halves
        ' alias C1 to C8 plus CreateDate in the same order so the union lines up, and C8 records
        ' which side the other module is on.
        WherePart = " (EAModule = 'KnowledgeBase' " & _
                    "And EAModuleID = " & KBID & ") "
        WherePart += " Union "
        WherePart = WherePart & "Select AssociationID as C1, " & _
            "PrimaryAssociationType as C2, " & _
            "EAModule as C3, " & _
            "EAModuleID as C4, " & _
            " PrimaryDescription as C5, " & _
            "Status as C6, " & _
            "'Modify' as C7, " & _
            "'Primary' as C8, " & _
            "CreateDate " & _
            " from Association where ( AssociatedEAModule = 'KnowledgeBase' " & _
            "And AssociatedEAModuleID = " & KBID & ")"
        MaxRows = Session("MaxRows")

        EAObject = CreateObject("EasyAccess.biz")
        ' Results are sorted by module, then newest first, and MaxRows and the login details from
        ' Session are passed through.
        RS = EAObject.EAGet("Association", _
            "AssociationID as C1, " & _
            "SecondaryAssociationType as C2, " & _
            "AssociatedEAModule as C3, " & _
            "AssociatedEAModuleID as C4, " & _
            "SecondaryDescription as C5, " & _
            "Status as C6, " & _
            "'Modify' as C7, " & _
            "'Secondary' as C8, " & _
            "CreateDate ", _
            WherePart, MaxRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordCount = RS.RecordCount
        DA = New OleDbDataAdapter
        DS = New DataSet
        ' OleDbDataAdapter.Fill copies the ADODB recordset's rows into a new table named Results,
        ' which becomes DS.Tables(0).
        DA.Fill(DS, RS, "Results")
        ' Columns are added in code on every bind, so clearing them first stops repeated binds
        ' from stacking duplicate columns.
        DataGrid1.Columns.Clear()

        crtColumn1 = New BoundColumn
        ' Header text is looked up in Application state by the session language followed by a
        ' phrase such as " Association Type".
        crtColumn1.HeaderText = Application.Item(Session("Language") & " Association Type")
        crtColumn1.DataField = "C2"
        DataGrid1.Columns.Add(crtColumn1)

        btnColumn1 = New ButtonColumn
        btnColumn1.HeaderText = Application.Item(Session("Language") & " Module")
        btnColumn1.DataTextField = "C3"
        ' Clicking the module name raises the item command Description_Click, and the Modify
        ' column raises AssociationID_Click.
        btnColumn1.CommandName = "Description_Click"
        btnColumn1.ItemStyle.ForeColor = Blue
        DataGrid1.Columns.Add(btnColumn1)

        crtColumn3 = New BoundColumn
        crtColumn3.HeaderText = Application.Item(Session("Language") & " ID")
        crtColumn3.DataField = "C4"
        DataGrid1.Columns.Add(crtColumn3)

        crtColumn2 = New BoundColumn
        crtColumn2.HeaderText = Application.Item(Session("Language") & " Item Description")
        crtColumn2.DataField = "C5"
        DataGrid1.Columns.Add(crtColumn2)

        crtColumn2 = New BoundColumn
        crtColumn2.HeaderText = Application.Item(Session("Language") & " Status")
        crtColumn2.DataField = "C6"
        DataGrid1.Columns.Add(crtColumn2)

        ' C1 (the AssociationID) and later C8 (Primary or Secondary) are bound in hidden columns,
        ' so each row carries them without showing them.
        crtColumn3 = New BoundColumn
        crtColumn3.HeaderText = Application.Item(Session("Language") & " ID")
        crtColumn3.DataField = "C1"
        crtColumn3.Visible = False
        DataGrid1.Columns.Add(crtColumn3)

        btnColumn2 = New ButtonColumn
        btnColumn2.HeaderText = Application.Item(Session("Language") & " Modify")
        btnColumn2.DataTextField = "C7"
        btnColumn2.CommandName = "AssociationID_Click"
        btnColumn2.ItemStyle.ForeColor = Blue
        btnColumn2.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(btnColumn2)

        crtColumn1 = New BoundColumn
        crtColumn1.HeaderText = Application.Item(Session("Language") & " Type")
        crtColumn1.DataField = "C8"
        crtColumn1.Visible = False
        DataGrid1.Columns.Add(crtColumn1)

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            ' Criteria starting with 1=2 show no message, and any other criteria show the
            ' localized No Search Results text.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = White
            End If

        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") _
                            & " " & DataGrid1.CurrentPageIndex + 1 & " " _
                            & Application.Item(Session("Language") & " Of") & " " _
                            & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White
            DataGrid1.Visible = True
            ' A page size of 5 is assumed. For page index 2, LowBounds is 3*5-4 = 11, and 3 rows
            ' give HighBounds 11+3-1 = 13, shown as 11-13 of RecordCount.
            LowBounds = (DataGrid1.CurrentPageIndex + 1) * 5 - 4
            HighBounds = (LowBounds + DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") _
                               & " " & LowBounds & "-" & HighBounds & " " _
                               & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = White
        End If

        DA.Dispose()
        EAObject = Nothing
        ' Exiting here keeps a normal run from falling into the trap label.
        Exit Sub
trap:
    End Sub

    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged

        Datagrid2.CurrentPageIndex = e.NewPageIndex
        ' The new index is kept in Session so it persists across later requests.
        Session.Remove("KnowledgeBaseAssociationsDatagrid2PageIndex")
        Session.Add("KnowledgeBaseAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()

    End Sub
    Public Sub Datagrid2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim ID As String

        ' On C1_Click, the first AssociatedEAModule entry is selected and relabelled with the
        ' EAModule selection, and the row's DataKeys value goes into EAModuleID.
        If e.CommandName = "C1_Click" Then
            ID = Datagrid2.DataKeys(e.Item.ItemIndex)
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = ID
        End If

    End Sub

End Class
