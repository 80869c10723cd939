Imports System.Web.UI

Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the shared DataGrid1 with one of several lists tied to the organization on the page,
    ''' picked by the OrganizationDatagridType string. Each branch asks the EasyAccess.biz object
    ''' for rows whose columns are renamed C1 to C5, together with five localized headers and a
    ''' command name, so one generic block below can build a button column and four bound columns
    ''' for any list. The rows are sorted using session settings, copied into a DataSet, bound, and
    ''' then described in PageLabel1 and NumFoundLabel. Sort and page state persist across calls in
    ''' the session keys OrganizationSearchSortOrder, OrganizationSearchSortColumn,
    ''' OrganizationSearchSortColumnNumber and OrganizationPageIndex.
    ''' </summary>
    Sub BindData(ByVal OrganizationDatagridType)
        ' Errors are trapped only when Session("Tracing") is exactly "False". With any other
        ' value, a runtime error is not handled here and goes up to the caller.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler

        Dim rs As New ADODB.Recordset

        Dim Columns As WebControls.BoundColumn
        Dim ButtonColumn1 As WebControls.ButtonColumn
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As Data.DataSet
        Dim RecordCount As Integer
        Dim DataGridHeader1 As String
        Dim DataGridHeader2 As String
        Dim DataGridHeader3 As String
        Dim DataGridHeader4 As String
        Dim DataGridHeader5 As String
        Dim DataGridCommand As String

        ' "Clear" jumps straight to lastline, so nothing is queried and DataGrid1 keeps whatever
        ' it already shows.
        If OrganizationDatagridType = "Clear" Then GoTo lastline

        ' The object is created late-bound, and every branch below calls EAGet with the same
        ' arguments: table, select list, criteria, row limit, order, then the login type, login ID
        ' and session ID. A type that matches no branch leaves rs as the unopened Recordset
        ' created above and leaves the headers as Nothing.
        Dim bizObject = CreateObject("EasyAccess.biz")

        If OrganizationDatagridType = "Attachments" Then
            ' Lists owned by the record are filtered by module name plus
            ' Session("RecordLockOrganizationID"), which is concatenated unquoted into the
            ' criteria. They use a fixed limit of 9999 rows rather than Session("MaxRows").
            rs = bizObject.EAGet("Attachments", "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", "EAModule = 'Organization' and EAModuleID = " & Session("RecordLockOrganizationID"), 9999, "Comments Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Headers are looked up in application state under the language value, a space, and a
            ' fixed key. If no such entry exists, the header is Nothing.
            DataGridHeader1 = Application.Item(Session("Language") & " AttachmentID")
            DataGridHeader2 = Application.Item(Session("Language") & " Comment")
            DataGridHeader3 = Application.Item(Session("Language") & " File Name")
            DataGridHeader4 = Application.Item(Session("Language") & " File Date")
            DataGridHeader5 = Application.Item(Session("Language") & " File Size")
            DataGridCommand = "AttachmentID_Click"
        End If

        If OrganizationDatagridType = "Attributes" Then
            rs = bizObject.EAGet("Attribute", "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", "EAModule = 'Organization' and EAModuleID = " & Session("RecordLockOrganizationID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " AttributeID")
            DataGridHeader2 = Application.Item(Session("Language") & " Attribute")
            DataGridHeader3 = Application.Item(Session("Language") & " Value")
            DataGridHeader4 = Application.Item(Session("Language") & " Submitter")
            DataGridHeader5 = Application.Item(Session("Language") & " CreateDate")
            DataGridCommand = "AttributeID_Click"
        End If

        ' Unlike the other branches, the search list takes its whole criteria string from
        ' Session("OrganizationSearchCriteria") and is not tied to the locked record.
        If OrganizationDatagridType = "Organization" Then
            rs = bizObject.EAGet("Organization", "OrganizationID as C1, OrganizationName as C2, StreetAddress as C3, City as C4, Phone as C5", Session("OrganizationSearchCriteria"), 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " OrganizationID")
            DataGridHeader2 = Application.Item(Session("Language") & " Organization Name")
            DataGridHeader3 = Application.Item(Session("Language") & " Street Address")
            DataGridHeader4 = Application.Item(Session("Language") & " City")
            DataGridHeader5 = Application.Item(Session("Language") & " Phone")
            DataGridCommand = "OrganizationID_Click"
        End If

        If OrganizationDatagridType = "JournalEntries" Then
            ' The constant empty C5 keeps every list at five columns, so the fixed column layout
            ' below still binds. Its header is set to "" to match.
            rs = bizObject.EAGet("JournalEntry", "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", "EAModule = 'Organization' and EAModuleID = " & Session("RecordLockOrganizationID"), 9999, "JournalEntryID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " JournalEntryID")
            DataGridHeader2 = Application.Item(Session("Language") & " Journal Entry")
            DataGridHeader3 = Application.Item(Session("Language") & " Agent")
            DataGridHeader4 = Application.Item(Session("Language") & " Entry Date")
            DataGridHeader5 = ""
            DataGridCommand = "JournalEntryID_Click"
        End If

        If OrganizationDatagridType = "Open Incidents" Then
            ' Only the name concatenation differs between the two queries: "+" when Version is
            ' "MSSQL", and the SQL-standard "||" for anything else.
            If Session("Version") = "MSSQL" Then
                ' Single quotes in the organization name are doubled so the name stays inside the
                ' quoted literal, for example O'Neil becomes O''Neil.
                rs = bizObject.EAGet("Incident", "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = bizObject.EAGet("Incident", "IncidentID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            DataGridHeader1 = Application.Item(Session("Language") & " IncidentID")
            DataGridHeader2 = Application.Item(Session("Language") & " Contact")
            DataGridHeader3 = Application.Item(Session("Language") & " Status")
            DataGridHeader4 = Application.Item(Session("Language") & " Priority")
            DataGridHeader5 = Application.Item(Session("Language") & " Summary")
            DataGridCommand = "IncidentID_Click"
        End If

        If OrganizationDatagridType = "Change Requests" Then
            If Session("Version") = "MSSQL" Then
                rs = bizObject.EAGet("Change", "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = bizObject.EAGet("Change", "ChangeID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            DataGridHeader1 = Application.Item(Session("Language") & " ChangeID")
            DataGridHeader2 = Application.Item(Session("Language") & " Contact")
            DataGridHeader3 = Application.Item(Session("Language") & " Status")
            DataGridHeader4 = Application.Item(Session("Language") & " Priority")
            DataGridHeader5 = Application.Item(Session("Language") & " Summary")
            DataGridCommand = "ChangeID_Click"
        End If

        If OrganizationDatagridType = "Projects" Then
            ' Projects match on the OrganizationName column, whereas incidents, changes, assets
            ' and categorizations match on Organization.
            rs = bizObject.EAGet("Project", "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", "OrganizationName = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed')", Session("MaxRows"), "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " ProjectID")
            DataGridHeader2 = Application.Item(Session("Language") & " Status")
            DataGridHeader3 = Application.Item(Session("Language") & " Priority")
            DataGridHeader4 = Application.Item(Session("Language") & " Manager")
            DataGridHeader5 = Application.Item(Session("Language") & " Comment")
            DataGridCommand = "ProjectID_Click"
        End If

        If OrganizationDatagridType = "Assets" Then
            rs = bizObject.EAGet("Asset", "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "' and AssetID > 0", Session("MaxRows"), "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " AssetID")
            DataGridHeader2 = Application.Item(Session("Language") & " Asset")
            DataGridHeader3 = Application.Item(Session("Language") & " Owner")
            DataGridHeader4 = Application.Item(Session("Language") & " Location")
            DataGridHeader5 = Application.Item(Session("Language") & " Comment")
            DataGridCommand = "AssetID_Click"
        End If

        If OrganizationDatagridType = "Audit" Then
            ' Audit rows are tied to the record through an ID column instead of EAModuleID.
            rs = bizObject.EAGet("Audit", "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", "EAModule = 'Organization' and ID = " & Session("RecordLockOrganizationID"), Session("MaxRows"), "AuditDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " AuditField")
            DataGridHeader2 = Application.Item(Session("Language") & " AgentID")
            DataGridHeader3 = Application.Item(Session("Language") & " BeforeValue")
            DataGridHeader4 = Application.Item(Session("Language") & " AfterValue")
            DataGridHeader5 = Application.Item(Session("Language") & " AuditDate")
            DataGridCommand = "AuditID_Click"
        End If

        If OrganizationDatagridType = "Categorizations" Then
            rs = bizObject.EAGet("Categorizations", "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", "Organization = '" & Replace(Name.Text, "'", "''") & "'", Session("MaxRows"), "CategorizationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " CategorizationID")
            DataGridHeader2 = Application.Item(Session("Language") & " Tier1")
            DataGridHeader3 = Application.Item(Session("Language") & " Tier2")
            DataGridHeader4 = Application.Item(Session("Language") & " Tier3")
            DataGridHeader5 = Application.Item(Session("Language") & " Tier4")
            DataGridCommand = "CategorizationID_Click"
        End If

        If OrganizationDatagridType = "Associations" Then
            ' The select list carries its own from, where and "union select" text, so one call
            ' covers both directions of a link. Associations where this organization is the
            ' associated side come from the embedded part, and those where it is the primary side
            ' come from the criteria argument.
            rs = bizObject.EAGet("Association", "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5 from Association where (AssociatedEAModule = 'Organization' and AssociatedEAModuleID = " & Session("RecordLockOrganizationID") & ") union select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", "(EAModule = 'Organization' and EAModuleID = " & Session("RecordLockOrganizationID") & ")", Session("MaxRows"), "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataGridHeader1 = Application.Item(Session("Language") & " AssociationID")
            DataGridHeader2 = Application.Item(Session("Language") & " Association Type")
            DataGridHeader3 = Application.Item(Session("Language") & " EAModule")
            DataGridHeader4 = Application.Item(Session("Language") & " EAModule ID")
            DataGridHeader5 = Application.Item(Session("Language") & " Status")
            DataGridCommand = "AssociationID_Click"
        End If

        ' The count is read once here, before sorting. It is used both for the page resets and for
        ' the "of N" total.
        RecordCount = rs.RecordCount

        ' Defaults on first use are ascending order on C1, with column index 0 as the highlighted
        ' column. The column name and its index are stored separately and must be kept in step by
        ' whoever changes the sort.
        If IsNothing(Session("OrganizationSearchSortOrder")) Then
            Session.Add("OrganizationSearchSortOrder", "Asc")
        End If

        If IsNothing(Session("OrganizationSearchSortColumn")) Then
            Session.Add("OrganizationSearchSortColumn", "C1")
        End If

        If IsNothing(Session("OrganizationSearchSortColumnNumber")) Then
            Session.Add("OrganizationSearchSortColumnNumber", 0)
        End If

        ' This builds a sort string such as "C3 Desc". Because it is applied to the recordset
        ' before Fill, rows are copied into the DataSet already in that order.
        rs.Sort = Session("OrganizationSearchSortColumn") & " " & Session("OrganizationSearchSortOrder")

        ' A result of 20 rows or fewer fits on one page, so the page index is reset to avoid
        ' pointing past the last page.
        If RecordCount <= 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        da = New OleDb.OleDbDataAdapter
        ds = New DataSet()
        ' This Fill overload copies the ADO recordset into a DataTable named "Results", which is
        ' the only table in ds and so becomes Tables(0) below.
        da.Fill(ds, rs, "Results")
        ' Columns are rebuilt on every call because the headers and command name change with the
        ' list type.
        DataGrid1.Columns.Clear()
        ' The first column renders C1 as a clickable button. Clicking it raises the grid's
        ' ItemCommand with DataGridCommand as the command name, for example "AttachmentID_Click".
        ButtonColumn1 = New WebControls.ButtonColumn()
        ButtonColumn1.HeaderText = DataGridHeader1
        ButtonColumn1.DataTextField = "C1"
        ButtonColumn1.SortExpression = "C1"
        ButtonColumn1.CommandName = DataGridCommand
        ButtonColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonColumn1)
        Columns = New WebControls.BoundColumn()
        Columns.HeaderText = DataGridHeader2
        Columns.DataField = "C2"
        Columns.SortExpression = "C2"
        DataGrid1.Columns.Add(Columns)
        Columns = New WebControls.BoundColumn()
        Columns.HeaderText = DataGridHeader3
        Columns.DataField = "C3"
        Columns.SortExpression = "C3"
        DataGrid1.Columns.Add(Columns)
        Columns = New WebControls.BoundColumn()
        Columns.HeaderText = DataGridHeader4
        Columns.DataField = "C4"
        Columns.SortExpression = "C4"
        DataGrid1.Columns.Add(Columns)
        Columns = New WebControls.BoundColumn()
        Columns.HeaderText = DataGridHeader5
        Columns.DataField = "C5"
        ' For these four types C5 holds Summary or Comments, and they get no SortExpression. Their
        ' fifth header therefore renders as plain text rather than a sort link.
        If OrganizationDatagridType <> "Projects" And OrganizationDatagridType <> "Open Incidents" And OrganizationDatagridType <> "Change Requests" And OrganizationDatagridType <> "Assets" Then Columns.SortExpression = "C5"
        DataGrid1.Columns.Add(Columns)

        If RecordCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        Dim FirstRecordInDataGrid As Integer
        Dim LastRecordInDataGrid As Integer
        ' When there are no rows, the grid and page label are hidden and the method exits early.
        ' That skips the disposal, the page index restore and the column highlight below.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            Exit Sub
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & CInt(DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' This assumes 20 rows per page. On page index 2 the first row is (3*20)-19 = 41; with
            ' 7 items shown, the last is 47, giving "41-47 Of 47".
            FirstRecordInDataGrid = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            LastRecordInDataGrid = (FirstRecordInDataGrid + DataGrid1.Items.Count - 1)
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRecordInDataGrid & "-" & LastRecordInDataGrid & " " & Application.Item(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        da.Dispose()
        bizObject = Nothing

        ' The saved index is assigned after DataBind and after the labels are built. The rows and
        ' text produced in this call therefore reflect the index in effect before this line.
        If Not IsNothing(Session("OrganizationPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("OrganizationPageIndex")
        End If


        ' Session("OrganizationSearchSortColumnNumber") picks which of the five columns is shaded.
        ' A value outside 0 to 4 raises an error here.
        DataGrid1.Columns(Session("OrganizationSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session("OrganizationSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

' Both the "Clear" jump and a normal finish end here. Turning error trapping off before Exit Sub
' stops the handler from applying past this point.
lastline:

        On Error GoTo 0
        Exit Sub

errorhandler:
        ErrorMessageLabel.Visible = True
        ' Each error is appended rather than replacing the label text, so messages from several
        ' calls pile up. The text includes HTML tags and a line break that separate the entries.
        ErrorMessageLabel.Text = ErrorMessageLabel.Text & "<u>Organization - BindData</u>: " & Err.Description & "<br>" & vbCrLf
        Err.Clear()
        Exit Sub
    End Sub

End Class
