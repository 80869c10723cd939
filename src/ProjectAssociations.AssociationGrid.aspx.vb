' Builds the list of associations for the project whose ID is in Session("RecordLockProjectID"),
' and handles paging and row clicks for a second grid. BindData queries associations from both
' sides, the project as primary module and as associated module, through a COM business object. It
' copies the ADODB recordset into a DataSet, rebuilds DataGrid1's columns in code and binds it. It
' then fills the page and count labels. Datagrid2 keeps its page index in Session and rebinds
' through BindData2; a row click copies that row's key into the module selection fields.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Web

Imports System.Web.UI

Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page

#Region " BindData "

    Sub BindData()
        ' Errors are trapped only when Session("Tracing") is "False". Any other value lets errors
        ' propagate instead of jumping to ErrorHandler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim DataGridColumn1, DataGridColumn3, DataGridColumn5, DataGridColumn6 As BoundColumn
        Dim DataGridColumn2, DataGridColumn4 As ButtonColumn

        'Load Primary Associations into datagrid
        Dim myReader As New ADODB.Recordset
        Dim bizObject As Object
        Dim MyDataAdapter As OleDbDataAdapter
        Dim MyDataSet As System.Data.DataSet
        Dim RowCount As Object
        Dim DataGridColumn7 As BoundColumn
        Dim MaxSelectRows As Object

        '*** Get Associations
        Dim mySearchCriteriaString As String

        ' Val turns a non-numeric or empty session value into 0. The criteria string also carries
        ' a second SELECT after Union, aliased C1–C8 plus CreateDate so its columns line up with
        ' the column list passed to EAGet. C8 tags each row as 'Secondary' (project is the primary
        ' module) or 'Primary' (project is the associated module).
        mySearchCriteriaString = " (EAModule = 'Project' And EAModuleID = " & Val(CStr(Session("RecordLockProjectID"))) & ") "

        mySearchCriteriaString &= " Union "
        mySearchCriteriaString &= "Select AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, " & _
                    " PrimaryDescription as C5, Status as C6, 'Modify' as C7, 'Primary' as C8, " & _
                    "CreateDate " & _
                    "from Association " & _
                    "where ( AssociatedEAModule = 'Project' And AssociatedEAModuleID = " & Val(CStr(Session("RecordLockProjectID"))) & ")"

        'Get MaxRows value
        MaxSelectRows = Session("MaxRows")

        'Get Associations recordset  -- use custom select columns for association 
        bizObject = CreateObject("EasyAccess.biz")
        ' Results are capped at Session("MaxRows") and ordered by module name (C3), then newest
        ' CreateDate first.
        myReader = bizObject.EAGet("Association", "AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, SecondaryDescription as C5, Status as C6, 'Modify' as C7, 'Secondary' as C8, CreateDate ", _
        mySearchCriteriaString, MaxSelectRows, "C3, CreateDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' This is the total row count, shown as the "Of N" figure, while DataGrid1.Items.Count is
        ' only the rows on the current page.
        RowCount = myReader.RecordCount

        MyDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        MyDataSet = New System.Data.DataSet

        MyDataAdapter.Fill(MyDataSet, myReader, "Results")
        ' Columns are created in code on every bind, so they are cleared first to avoid adding a
        ' second copy on each postback.
        DataGrid1.Columns.Clear()

        DataGridColumn7 = New BoundColumn
        ' Each header text is looked up in Application state under the session language prefix
        ' joined to the English label.
        DataGridColumn7.HeaderText = Application(Session("Language") & " Association Type")
        DataGridColumn7.DataField = "C2"
        DataGrid1.Columns.Add(DataGridColumn7)

        DataGridColumn2 = New ButtonColumn
        DataGridColumn2.HeaderText = Application(Session("Language") & " Module")
        DataGridColumn2.DataTextField = "C3"
        DataGridColumn2.CommandName = "Description_Click"
        DataGridColumn2.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(DataGridColumn2)

        DataGridColumn3 = New BoundColumn
        DataGridColumn3.HeaderText = Application(Session("Language") & " ID")
        DataGridColumn3.DataField = "C4"
        DataGrid1.Columns.Add(DataGridColumn3)

        DataGridColumn5 = New BoundColumn
        DataGridColumn5.HeaderText = Application(Session("Language") & " Item Description")
        DataGridColumn5.DataField = "C5"
        DataGrid1.Columns.Add(DataGridColumn5)

        DataGridColumn6 = New BoundColumn
        DataGridColumn6.HeaderText = Application(Session("Language") & " Status")
        DataGridColumn6.DataField = "C6"
        DataGrid1.Columns.Add(DataGridColumn6)

        ' C1 (AssociationID) and C8 (Primary/Secondary) are bound in hidden columns, so each row
        ' carries them without showing them.
        DataGridColumn1 = New BoundColumn
        DataGridColumn1.HeaderText = Application(Session("Language") & " ID")
        DataGridColumn1.DataField = "C1"
        DataGridColumn1.Visible = False
        DataGrid1.Columns.Add(DataGridColumn1)

        DataGridColumn4 = New ButtonColumn
        DataGridColumn4.HeaderText = Application(Session("Language") & " Modify")
        DataGridColumn4.DataTextField = "C7"
        DataGridColumn4.CommandName = "AssociationID_Click"
        DataGridColumn4.ItemStyle.ForeColor = Color.Blue
        DataGridColumn4.ItemStyle.Width = Unit.Pixel(30)
        DataGrid1.Columns.Add(DataGridColumn4)

        DataGridColumn7 = New BoundColumn
        DataGridColumn7.HeaderText = Application(Session("Language") & " Type")
        DataGridColumn7.DataField = "C8"
        DataGridColumn7.Visible = False
        DataGrid1.Columns.Add(DataGridColumn7)

        DataGrid1.DataSource = MyDataSet.Tables("Results").DefaultView
        DataGrid1.DataBind()

        'Display "no records found" if datagrid1 is empty
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the global search criteria begin with "1=2", the empty result is expected and
            ' no "not found" message is shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Associations found for this Project.")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim FirstObjectiveNumberOnPage, LastObjectiveNumberOnPage As Integer
            ' Assumes five rows per page. On page index 2, the first number is (3*5)-4 = 11; with
            ' 3 items on the page the last is 11+3-1 = 13.
            FirstObjectiveNumberOnPage = ((DataGrid1.CurrentPageIndex + 1) * 5) - 4
            LastObjectiveNumberOnPage = FirstObjectiveNumberOnPage + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & FirstObjectiveNumberOnPage & "-" & LastObjectiveNumberOnPage & " " & Application(Session("Language") & " Of") & " " & RowCount
            NumFoundLabel.ForeColor = Color.White
        End If

        MyDataAdapter.Dispose()
        bizObject = Nothing
        ' Exit Sub keeps normal completion from falling into the error label.
        Exit Sub

' Trapped errors end the method silently, leaving the grid as far as it was built.
ErrorHandler:
    End Sub

#End Region

    ''' <summary>
    ''' The new page index is stored in Session, removed and re-added, so it can be restored later,
    ''' and the grid is rebound for that page.
    ''' </summary>
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged

        Datagrid2.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProjectAssociationsDatagrid2PageIndex")
        Session.Add("ProjectAssociationsDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        BindData2()

    End Sub

    ''' <summary>
    ''' Only the "C1_Click" command acts. It reads the row's key from DataKeys, selects the first
    ''' entry of AssociatedEAModule and sets that entry's text to the module chosen in EAModule,
    ''' then puts the key into EAModuleID.
    ''' </summary>
    Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "C1_Click" Then
            Dim ObjectiveID As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            AssociatedEAModule.SelectedIndex = 0
            AssociatedEAModule.Items(0).Text = EAModule.SelectedItem.Text
            EAModuleID.Text = ObjectiveID
        End If

    End Sub

End Class
