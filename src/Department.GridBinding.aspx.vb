Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Partial Public Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the page's DataGrid1 with one of several lists tied to the current department, chosen
    ''' by the type string passed in, such as its attachments, open incidents, assets or audit
    ''' trail. Each type fetches five fields aliased C1 to C5 through the late-bound EAGet call,
    ''' then picks localized headers from Application state and a command name for the clickable
    ''' first column. The shared tail sorts the recordset by the sort column and order kept in
    ''' Session, copies it into a DataSet, rebuilds five grid columns, binds them and fills the
    ''' paging and record-count labels. Session supplies the locked department ID, search criteria,
    ''' row limit, language, login details and page index. The ErrorHandler label is reached on both
    ''' the normal and the error path, so the recordset is closed either way.
    ''' </summary>
    Public Sub BindData(ByVal DepartmentDatagridType)

        ' Five of these are header texts; Column6Name is instead the CommandName given to the
        ' first column's buttons, which tells a click handler which kind of record was chosen.
        Dim Column1Name, Column2Name, Column3Name, Column4Name, Column5Name, Column6Name As String

        ' Errors jump to the cleanup at ErrorHandler only when tracing is exactly "False"; any
        ' other value lets them surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim MyRS As New ADODB.Recordset

        ' "Clear" leaves before any fetch, so the grid keeps whatever columns and data it already
        ' had.
        If DepartmentDatagridType = "Clear" Then Exit Sub

        Dim bizObject 
        ' The business object is created by ProgID and called late-bound, so EAGet's signature is
        ' not checked when compiling.
        bizObject = CreateObject("EasyAccess.biz")

        ' Lists scoped by Session("RecordLockDepartmentID") use a fixed limit of 9999 rows, while
        ' the lists matched by department name use Session("MaxRows").
        If DepartmentDatagridType = "Attachments" Then
            MyRS = bizObject.EAGet("Attachments", _
            "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", _
            "EAModule = 'Department' and EAModuleID = " & Session("RecordLockDepartmentID"), 9999, _
            "Comments Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Headers are Application entries keyed by the language plus a space and a label; with
            ' Session("Language") set to "EN", this reads Application("EN AttachmentID").
            Column1Name = Application(Session("Language") & " AttachmentID")
            Column2Name = Application(Session("Language") & " Comment")
            Column3Name = Application(Session("Language") & " File Name")
            Column4Name = Application(Session("Language") & " File Date")
            Column5Name = Application(Session("Language") & " File Size")
            Column6Name = "AttachmentID_Click"
        End If

        If DepartmentDatagridType = "Attributes" Then
            MyRS = bizObject.EAGet("Attribute", _
            "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", _
            "EAModule = 'Department' and EAModuleID = " & Session("RecordLockDepartmentID"), 9999, _
            "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " AttributeID")
            Column2Name = Application(Session("Language") & " Attribute")
            Column3Name = Application(Session("Language") & " Value")
            Column4Name = Application(Session("Language") & " Submitter")
            Column5Name = Application(Session("Language") & " CreateDate")
            Column6Name = "AttributeID_Click"
        End If

        ' Unlike the other types, this is the department search itself, so its filter is the whole
        ' criteria string saved in Session rather than the locked record's ID.
        If DepartmentDatagridType = "Department" Then
            MyRS = bizObject.EAGet("Department", _
            "DepartmentID as C1, DepartmentName as C2, StreetAddress as C3, City as C4, Phone as C5", _
            Session("DepartmentSearchCriteria"), 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " DepartmentID")
            Column2Name = Application(Session("Language") & " Department Name")
            Column3Name = Application(Session("Language") & " Street Address")
            Column4Name = Application(Session("Language") & " City")
            Column5Name = Application(Session("Language") & " Phone")
            Column6Name = "DepartmentID_Click"
        End If

        ' The fifth field is the constant '' and its header is empty, so the grid shows a blank
        ' fifth column for journal entries.
        If DepartmentDatagridType = "JournalEntries" Then
            MyRS = bizObject.EAGet("JournalEntry", _
            "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", _
            "EAModule = 'Department' and EAModuleID = " & Session("RecordLockDepartmentID"), 9999, _
            "JournalEntryID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " JournalEntryID")
            Column2Name = Application(Session("Language") & " Journal Entry")
            Column3Name = Application(Session("Language") & " Agent")
            Column4Name = Application(Session("Language") & " Entry Date")
            Column5Name = ""
            Column6Name = "JournalEntryID_Click"
        End If
		
        If DepartmentDatagridType = "Open Incidents" Then
            ' The two branches differ only in string joining: "+" for the MSSQL setting and the
            ' standard "||" otherwise, giving C2 as first name, a space, then last name.
            If Session("Version") = "MSSQL" Then
                MyRS = bizObject.EAGet("Incident", _
                "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                "Department = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), _
                "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                MyRS = bizObject.EAGet("Incident", _
                "IncidentID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                "Department = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), _
                "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            Column1Name = Application(Session("Language") & " IncidentID")
            Column2Name = Application(Session("Language") & " Contact")
            Column3Name = Application(Session("Language") & " Status")
            Column4Name = Application(Session("Language") & " Priority")
            Column5Name = Application(Session("Language") & " Summary")
            Column6Name = "IncidentID_Click"
        End If

        If DepartmentDatagridType = "Change Requests" Then
            If Session("Version") = "MSSQL" Then
                MyRS = bizObject.EAGet("Change", _
                "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                "Department = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), _
                "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                MyRS = bizObject.EAGet("Change", _
                "ChangeID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                "Department = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), _
                "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            Column1Name = Application(Session("Language") & " ChangeID")
            Column2Name = Application(Session("Language") & " Contact")
            Column3Name = Application(Session("Language") & " Status")
            Column4Name = Application(Session("Language") & " Priority")
            Column5Name = Application(Session("Language") & " Summary")
            Column6Name = "ChangeID_Click"

        End If

        ' Projects match on a DepartmentName column and leave out closed, cancelled and completed
        ' ones.
        If DepartmentDatagridType = "Projects" Then
            MyRS = bizObject.EAGet("Project", _
            "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", _
            "DepartmentName = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed')", Session("MaxRows"), _
            "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " ProjectID")
            Column2Name = Application(Session("Language") & " Status")
            Column3Name = Application(Session("Language") & " Priority")
            Column4Name = Application(Session("Language") & " Manager")
            Column5Name = Application(Session("Language") & " Comment")
            Column6Name = "ProjectID_Click"
        End If

        If DepartmentDatagridType = "Assets" Then
            MyRS = bizObject.EAGet("Asset", _
            "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", _
            "Department = '" & Replace(Name.Text, "'", "''") & "' and AssetID > 0", Session("MaxRows"), _
            "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " AssetID")
            Column2Name = Application(Session("Language") & " Asset")
            Column3Name = Application(Session("Language") & " Owner")
            Column4Name = Application(Session("Language") & " Location")
            Column5Name = Application(Session("Language") & " Comment")
            Column6Name = "AssetID_Click"
        End If

        ' Audit rows are matched on an ID column rather than EAModuleID, and the command name
        ' mentions AuditID although C1 holds the audited field name.
        If DepartmentDatagridType = "Audit" Then
            MyRS = bizObject.EAGet("Audit", _
            "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", _
            "EAModule = 'Department' and ID = " & Session("RecordLockDepartmentID"), Session("MaxRows"), _
            "AuditDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " AuditField")
            Column2Name = Application(Session("Language") & " AgentID")
            Column3Name = Application(Session("Language") & " BeforeValue")
            Column4Name = Application(Session("Language") & " AfterValue")
            Column5Name = Application(Session("Language") & " AuditDate")
            Column6Name = "AuditID_Click"
        End If
		
        ' Product, Version, Platform and DB are shown under the Tier1 to Tier4 headers.
        If DepartmentDatagridType = "Categorizations" Then
            MyRS = bizObject.EAGet("Categorizations", _
            "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", _
            "Department = '" & Replace(Name.Text, "'", "''") & "'", Session("MaxRows"), _
            "CategorizationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " CategorizationID")
            Column2Name = Application(Session("Language") & " Tier1")
            Column3Name = Application(Session("Language") & " Tier2")
            Column4Name = Application(Session("Language") & " Tier3")
            Column5Name = Application(Session("Language") & " Tier4")
            Column6Name = "CategorizationID_Click"
        End If
		
        If DepartmentDatagridType = "Associations" Then
            ' The field text carries its own from clause, where clause and union, so after being
            ' placed behind a select it yields rows where this department is the associated side,
            ' and the criteria argument then filters the second select to rows where it is the
            ' primary side.
            MyRS = bizObject.EAGet("Association", _
            "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5" & _
            " from Association where (AssociatedEAModule = 'Department' and AssociatedEAModuleID = " & Session("RecordLockDepartmentID") & _
            ") union select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", _
            "(EAModule = 'Department' and EAModuleID = " & Session("RecordLockDepartmentID") & ")", Session("MaxRows"), _
            "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Column1Name = Application(Session("Language") & " AssociationID")
            Column2Name = Application(Session("Language") & " Association Type")
            Column3Name = Application(Session("Language") & " EAModule")
            Column4Name = Application(Session("Language") & " EAModule ID")
            Column5Name = Application(Session("Language") & " Status")
            Column6Name = "AssociationID_Click"
        End If

        Dim MyRecordCount
        ' The count is taken before the sort and the copy, and it is the total shown in the
        ' "Displaying" label and the test for resetting the page.
        MyRecordCount = MyRS.RecordCount
        ' Defaults on first use: ascending order on C1, with column 0 as the one highlighted
        ' below.
        If IsNothing(Session("DepartmentSearchSortOrder")) Then Session.Add("DepartmentSearchSortOrder", "Asc")
        If IsNothing(Session("DepartmentSearchSortColumn")) Then Session.Add("DepartmentSearchSortColumn", "C1")
        If IsNothing(Session("DepartmentSearchSortColumnNumber")) Then Session.Add("DepartmentSearchSortColumnNumber", 0)
        ' This sort on the C aliases is applied to the recordset before it is copied, so the
        ' session's sort replaces the order each EAGet call asked for.
        MyRS.Sort = Session("DepartmentSearchSortColumn") & " " & Session("DepartmentSearchSortOrder")

        ' With 20 rows or fewer there is only one page, so a page index left over from a longer
        ' list is reset to stay in range.
        If MyRecordCount <= 20 Then DataGrid1.CurrentPageIndex = 0

        Dim MyDataAdapter As New OleDbDataAdapter()
        Dim SearchResults As New DataSet
        ' Fill copies the ADO recordset into a new table named "Results", which is the only table
        ' and so Tables(0) below.
        MyDataAdapter.Fill(SearchResults, MyRS, "Results")

        ' Columns are rebuilt on every call because the header texts and command name change with
        ' the type; without the clear, each bind would add five more columns.
        DataGrid1.Columns.Clear()
        ' The first column shows C1 as blue buttons whose CommandName is Column6Name, so clicking
        ' an ID raises the grid's item command with that name.
        Dim columnC1 As New ButtonColumn
        columnC1.HeaderText = Column1Name
        columnC1.DataTextField = "C1"
        columnC1.SortExpression = "C1"
        columnC1.CommandName = Column6Name
        columnC1.ItemStyle.ForeColor = Blue
        DataGrid1.Columns.Add(columnC1)

        Dim columnC2 As New BoundColumn
        columnC2.HeaderText = Column2Name
        columnC2.DataField = "C2"
        columnC2.SortExpression = "C2"
        DataGrid1.Columns.Add(columnC2)

        Dim columnC3 As New BoundColumn
        columnC3.HeaderText = Column3Name
        columnC3.DataField = "C3"
        columnC3.SortExpression = "C3"
        DataGrid1.Columns.Add(columnC3)

        Dim columnC4 As New BoundColumn
        columnC4.HeaderText = Column4Name
        columnC4.DataField = "C4"
        columnC4.SortExpression = "C4"
        DataGrid1.Columns.Add(columnC4)

        Dim columnC5 As New BoundColumn
        columnC5.HeaderText = Column5Name
        columnC5.DataField = "C5"
        ' For these four types the fifth column gets no sort expression, so its header cannot be
        ' clicked to sort.
        If DepartmentDatagridType <> "Projects" And DepartmentDatagridType <> "Open Incidents" And DepartmentDatagridType <> "Change Requests" And DepartmentDatagridType <> "Assets" Then
            columnC5.SortExpression = "C5"
        End If
        DataGrid1.Columns.Add(columnC5)

        If MyRecordCount < 20 Then DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataSource = SearchResults.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            ' Produces text such as "Viewing Page 2 Of 5", built from localized words and the
            ' grid's one-based page number.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White
            DataGrid1.Visible = True

            Dim StartRecord As Integer
            Dim EndRecord As Integer
            ' This assumes 20 rows per page: page index 2 gives (3 * 20) - 19 = 41, and with 7
            ' items on that page the label reads 41-47.
            StartRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19

            EndRecord = StartRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & StartRecord & "-" & EndRecord & " " & Application(Session("Language") & " Of") & " " & MyRecordCount
            NumFoundLabel.ForeColor = White
        End If

        MyDataAdapter.Dispose()
        bizObject = Nothing

        ' The saved page index is applied after binding and after the labels are filled, so it
        ' affects the grid's state for the next bind, not the items or labels already produced.
        If Not IsNothing(Session("DepartmentPageIndex")) Then DataGrid1.CurrentPageIndex = Session("DepartmentPageIndex")

        ' The sorted column is shaded by its index, which defaults to 0, the C1 button column.
        DataGrid1.Columns(session("DepartmentSearchSortColumnNumber")).HeaderStyle.BackColor = Gainsboro
        DataGrid1.Columns(session("DepartmentSearchSortColumnNumber")).ItemStyle.BackColor = Gainsboro

ErrorHandler:
        ' Reached after normal completion as well as after an error; the recordset is closed only
        ' if it exists and is still open.
        If Not MyRS Is Nothing AndAlso MyRS.State <> ObjectStateEnum.adStateClosed Then MyRS.Close()
        MyRS = Nothing

    End Sub
End Class
