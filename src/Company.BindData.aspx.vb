Imports System.IO
Imports System.Math
Imports System.Net.Mail
Imports System.Web.UI.WebControls
Imports ADODB

Partial Class Company
    Inherits System.Web.UI.Page

    Sub BindData(ByVal CompanyDatagridType)

        ' The error handler is installed only when Tracing is exactly "False". With any other
        ' value, errors are not caught here, and the cleanup at ErrorHandler does not run.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim ColumnBound2 As BoundColumn
        Dim ColumnBound3 As BoundColumn
        Dim ColumnButton As ButtonColumn
        Dim ObjectCompany As Object
        Dim ObjectErrorHandler As New EA.Error
        Dim DatabaseAdapter As OleDb.OleDbDataAdapter
        Dim resultsRecordset As New Recordset
        Dim DataSet As DataSet
        Dim C6 As String
        Dim C7 As String
        Dim C8 As String
        Dim C9 As String
        Dim Column11 As String
        Dim RowTotal As Object
        Dim DataGridToolTip As String

        ' ClearCompany stores "Clear" as the grid type, so binding in that state leaves the grid
        ' exactly as it was cleared.
        If CompanyDatagridType = "Clear" Then Exit Sub

        ' The business component is late-bound, so EAGet and its recordset are resolved at run
        ' time. Each branch below passes: table name, a field list aliased C1 to C5, a filter, an
        ' empty argument, a row limit, an order clause, then login type, login ID and session ID.
        ObjectCompany = CreateObject("EasyAccess.biz")

        ' Exactly one branch matches a known type. If the type is unknown, resultsRecordset stays
        ' the new, unopened recordset and every header variable stays unset.
        If CompanyDatagridType = "Attachments" Then
            ' Child lists such as attachments are tied to the loaded company by module name plus
            ' Session("RecordLockCompanyID"). They pass 9999 where the incident, change, project
            ' and asset lists pass Session("MaxRows").
            resultsRecordset = ObjectCompany.EAGet("Attachments", "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", "EAModule = 'Company' and EAModuleID = " & Session("RecordLockCompanyID"), , 9999, "Comments Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Headers are looked up by language prefix plus label. With Session("Language") =
            ' "English" this reads Application("English AttachmentID").
            C6 = Application.Item(Session("Language") & " AttachmentID")
            C7 = Application.Item(Session("Language") & " Comment")
            C8 = Application.Item(Session("Language") & " File Name")
            C9 = Application.Item(Session("Language") & " File Date")
            Column11 = Application.Item(Session("Language") & " File Size")
            DataGridToolTip = "AttachmentID_Click"
        End If

        If CompanyDatagridType = "Attributes" Then
            resultsRecordset = ObjectCompany.EAGet("Attribute", "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", "EAModule = 'Company' and EAModuleID = " & Session("RecordLockCompanyID"), , 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " AttributeID")
            C7 = Application.Item(Session("Language") & " Attribute")
            C8 = Application.Item(Session("Language") & " Value")
            C9 = Application.Item(Session("Language") & " Submitter")
            Column11 = Application.Item(Session("Language") & " CreateDate")
            DataGridToolTip = "AttributeID_Click"
        End If

        If CompanyDatagridType = "Company" Then
            ' The company search list takes its whole filter from
            ' Session("CompanySearchCriteria"), not from the loaded record.
            resultsRecordset = ObjectCompany.EAGet("Company", "CompanyID as C1, CompanyName as C2, StreetAddress as C3, City as C4, Phone as C5", Session("CompanySearchCriteria"), , 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " CompanyID")
            C7 = Application.Item(Session("Language") & " CompanyName")
            C8 = Application.Item(Session("Language") & " Street Address")
            C9 = Application.Item(Session("Language") & " City")
            Column11 = Application.Item(Session("Language") & " Phone")
            DataGridToolTip = "CompanyID_Click"
        End If

        If CompanyDatagridType = "JournalEntries" Then
            ' Journal entries have only four real fields. C5 is an empty literal and Column11 is
            ' blank, so the fifth column has no header and no data.
            resultsRecordset = ObjectCompany.EAGet("JournalEntry", "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", "EAModule = 'Company' and EAModuleID = " & Session("RecordLockCompanyID"), , 9999, "JournalEntryID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " JournalEntryID")
            C7 = Application.Item(Session("Language") & " Journal Entry")
            C8 = Application.Item(Session("Language") & " Agent")
            C9 = Application.Item(Session("Language") & " Entry Date")
            Column11 = ""
            DataGridToolTip = "JournalEntryID_Click"
        End If

        If CompanyDatagridType = "Open Incidents" Then
            ' Incidents are matched by the company name in the Name box, not by ID. Doubling
            ' quotes keeps names intact inside the SQL literal: O'Brien becomes 'O''Brien'.
            resultsRecordset = ObjectCompany.EAGet("Incident", "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "CompanyName = '" & Replace(Me.Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", , Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " IncidentID")
            C7 = Application.Item(Session("Language") & " Contact")
            C8 = Application.Item(Session("Language") & " Status")
            C9 = Application.Item(Session("Language") & " Priority")
            Column11 = Application.Item(Session("Language") & " Summary")
            DataGridToolTip = "IncidentID_Click"
        End If

        If CompanyDatagridType = "Change Requests" Then
            ' The Change table's company column is named Company, while the Incident and Project
            ' tables use CompanyName.
            resultsRecordset = ObjectCompany.EAGet("Change", "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "Company = '" & Replace(Me.Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", , Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " ChangeID")
            C7 = Application.Item(Session("Language") & " Contact")
            C8 = Application.Item(Session("Language") & " Status")
            C9 = Application.Item(Session("Language") & " Priority")
            Column11 = Application.Item(Session("Language") & " Summary")
            DataGridToolTip = "ChangeID_Click"
        End If

        If CompanyDatagridType = "Projects" Then
            resultsRecordset = ObjectCompany.EAGet("Project", "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", "CompanyName = '" & Replace(Me.Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed')", , Session("MaxRows"), "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " ProjectID")
            C7 = Application.Item(Session("Language") & " Status")
            C8 = Application.Item(Session("Language") & " Priority")
            C9 = Application.Item(Session("Language") & " Manager")
            Column11 = Application.Item(Session("Language") & " Comment")
            DataGridToolTip = "ProjectID_Click"
        End If

        If CompanyDatagridType = "Assets" Then
            resultsRecordset = ObjectCompany.EAGet("Asset", "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", "Company = '" & Replace(Me.Name.Text, "'", "''") & "' And AssetID > 0", , Session("MaxRows"), "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " AssetID")
            C7 = Application.Item(Session("Language") & " Asset")
            C8 = Application.Item(Session("Language") & " Owner")
            C9 = Application.Item(Session("Language") & " Location")
            Column11 = Application.Item(Session("Language") & " Comment")
            DataGridToolTip = "AssetID_Click"
        End If

        If CompanyDatagridType = "Audit" Then
            ' The Audit table keys the company by ID rather than EAModuleID. The command name
            ' AuditID_Click is set, but C1 here holds AuditField, not an ID.
            resultsRecordset = ObjectCompany.EAGet("Audit", "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", "EAModule = 'Company' and ID = " & Session("RecordLockCompanyID"), , Session("MaxRows"), "AuditDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " AuditField")
            C7 = Application.Item(Session("Language") & " AgentID")
            C8 = Application.Item(Session("Language") & " BeforeValue")
            C9 = Application.Item(Session("Language") & " AfterValue")
            Column11 = Application.Item(Session("Language") & " AuditDate")
            DataGridToolTip = "AuditID_Click"
        End If

        If CompanyDatagridType = "Categorizations" Then
            ' The headers are the Tier1 to Tier4 labels, while the data comes from Product,
            ' Version, Platform and DB.
            resultsRecordset = ObjectCompany.EAGet("Categorizations", "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", "Company = '" & Replace(Me.Name.Text, "'", "''") & "'", , Session("MaxRows"), "CategorizationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " CategorizationID")
            C7 = Application.Item(Session("Language") & " Tier1")
            C8 = Application.Item(Session("Language") & " Tier2")
            C9 = Application.Item(Session("Language") & " Tier3")
            Column11 = Application.Item(Session("Language") & " Tier4")
            DataGridToolTip = "CategorizationID_Click"
        End If

        If CompanyDatagridType = "Associations" Then
            ' The field list contains its own FROM, WHERE and UNION SELECT. Joined with the table
            ' and filter arguments, it returns links where this company is the associated module.
            ' It also returns links where it is the primary module, with the type and module
            ' columns swapped for each direction.
            resultsRecordset = ObjectCompany.EAGet("Association", "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5 from Association where (AssociatedEAModule = 'Company' and AssociatedEAModuleID = " & Session("RecordLockCompanyID") & ") union select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", "(EAModule = 'Company' and EAModuleID = " & Session("RecordLockCompanyID") & ")", , Session("MaxRows"), "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            C6 = Application.Item(Session("Language") & " AssociationID")
            C7 = Application.Item(Session("Language") & " Association Type")
            C8 = Application.Item(Session("Language") & " EAModule")
            C9 = Application.Item(Session("Language") & " EAModule ID")
            Column11 = Application.Item(Session("Language") & " Status")
            DataGridToolTip = "AssociationID_Click"
        End If

        'Bind Recordset to Grid

        RowTotal = resultsRecordset.RecordCount

        ' Sort defaults are added only when missing: ascending on C1, with column index 0
        ' highlighted.
        If IsNothing(Session("CompanySearchSortOrder")) Then Session.Add("CompanySearchSortOrder", "Asc")
        If IsNothing(Session("CompanySearchSortColumn")) Then Session.Add("CompanySearchSortColumn", "C1")
        If IsNothing(Session("CompanySearchSortColumnNumber")) Then Session.Add("CompanySearchSortColumnNumber", 0)

        ' The ADO recordset is sorted before copying, for example "C3 Desc". Sorting by the C
        ' aliases works the same for every grid type.
        resultsRecordset.Sort = Session("CompanySearchSortColumn") & " " & Session("CompanySearchSortOrder")

        DatabaseAdapter = New OleDb.OleDbDataAdapter
        DataSet = New DataSet
        ' The adapter copies the ADO rows into a new DataTable named "Results". It is the only
        ' table in the fresh DataSet, so Tables(0) refers to it below.
        DatabaseAdapter.Fill(DataSet, resultsRecordset, "Results")

        ' Columns are rebuilt on every bind because header text, command name and sortability
        ' change with the grid type.
        Me.DataGrid1.Columns.Clear()

        Dim Column1 As String

        'Configure First Column

        ColumnButton = New ButtonColumn 'Current Record ID
        ColumnButton.HeaderText = C6
        ColumnButton.DataTextField = "C1"
        ColumnButton.SortExpression = "C1"
        ' The command name is set from the DataGridToolTip value, for example "CompanyID_Click".
        ' This lets the grid's item-command handling tell which list's ID link was clicked.
        ColumnButton.CommandName = DataGridToolTip
        ColumnButton.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Me.DataGrid1.Columns.Add(ColumnButton)

        'Configure Remaining Columns

        ColumnBound2 = New BoundColumn  'Column1
        ColumnBound2.HeaderText = C7
        ColumnBound2.DataField = "C2"
        ColumnBound2.SortExpression = "C2"
        Me.DataGrid1.Columns.Add(ColumnBound2)

        ColumnBound3 = New BoundColumn  'Column2
        ColumnBound3.HeaderText = C8
        ColumnBound3.DataField = "C3"
        ColumnBound3.SortExpression = "C3"
        Me.DataGrid1.Columns.Add(ColumnBound3)

        Dim ColumnBound4 As BoundColumn
        ColumnBound4 = New BoundColumn  'Column3
        ColumnBound4.HeaderText = C9
        ColumnBound4.DataField = "C4"
        ColumnBound4.SortExpression = "C4"
        Me.DataGrid1.Columns.Add(ColumnBound4)

        Dim ColumnBound5 As BoundColumn
        ColumnBound5 = New BoundColumn  'Column4
        ColumnBound5.HeaderText = Column11
        ColumnBound5.DataField = "C5"

        ' For projects, incidents, change requests and assets, the fifth column gets no sort
        ' expression, so its header cannot sort those lists.
        If CompanyDatagridType <> "Projects" And CompanyDatagridType <> "Open Incidents" And CompanyDatagridType <> "Change Requests" And CompanyDatagridType <> "Assets" Then
            ColumnBound5.SortExpression = "C5"
        End If

        Me.DataGrid1.Columns.Add(ColumnBound5)

        ' The saved page index is restored, then reset to 0 if it now starts past the end. For
        ' example, with page index 3 and PageSize 20, 60 >= 45 rows sends the grid back to page 0.
        If Not IsNothing(Session("CompanyPageIndex")) Then Me.DataGrid1.CurrentPageIndex = Session("CompanyPageIndex")
        If Me.DataGrid1.CurrentPageIndex * Me.DataGrid1.PageSize >= RowTotal Then Me.DataGrid1.CurrentPageIndex = 0
        ' Twenty rows or fewer fit on the first page, matching the 20-row arithmetic below.
        If RowTotal <= 20 Then Me.DataGrid1.CurrentPageIndex = 0
        ' The page index must be final before DataBind, which renders only that page's rows.
        Me.DataGrid1.DataSource = DataSet.Tables(0)
        Me.DataGrid1.DataBind()

        'Display Grid Line Details (Current Page, Page Total, Lines Displayed, and Total # of Rows)

        If Me.DataGrid1.Items.Count = 0 Then
            Me.PageLabel1.Visible = False
            Me.DataGrid1.Visible = False
            Me.NumFoundLabel.Text = ""
        Else
            ' Page numbers are shown 1-based, for example "Viewing Page 3 Of 3" when
            ' CurrentPageIndex is 2.
            Me.PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Me.DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Me.DataGrid1.PageCount
            Me.PageLabel1.Visible = True
            Me.PageLabel1.ForeColor = Drawing.Color.White
            Me.DataGrid1.Visible = True
            Dim NumberStartRow As Integer
            Dim NumberEndRow As Integer
            ' The row range assumes 20 rows per page. For page index 2, the start is 3*20-19 = 41.
            ' With 5 items on that page, the end is 45.
            NumberStartRow = ((Me.DataGrid1.CurrentPageIndex + 1) * 20) - 19
            NumberEndRow = NumberStartRow + DataGrid1.Items.Count - 1
            ' RowTotal is the full recordset count, not just the rows on this page.
            Me.NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & NumberStartRow & "-" & NumberEndRow & " " & Application.Item(Session("Language") & " Of") & " " & RowTotal
            Me.NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        DatabaseAdapter.Dispose()
        ' Releasing the reference lets the late-bound component be freed once this bind is done.
        ObjectCompany = Nothing

        ' The column at the stored sort index is shaded, so it must be within 0 to 4, the five
        ' columns added above.
        Me.DataGrid1.Columns.Item(Session("CompanySearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid1.Columns.Item(Session("CompanySearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

        ' Leaving here keeps the success path from falling into the cleanup below.
        Exit Sub

ErrorHandler:
        ' The trace warning records the grid type and error text. The grid and paging labels are
        ' then hidden, so a partly bound grid is not shown.
        Trace.Warn("Company", "BindData " & CompanyDatagridType & ": " & Err.Description)
        Me.DataGrid1.Visible = False
        Me.PageLabel1.Visible = False
        Me.NumFoundLabel.Text = ""

    End Sub

End Class
