Imports System.Data
Imports System.Data.OleDb
Imports System.EventArgs
Imports System.Object
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic.Strings
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Web
Imports Microsoft.Reporting.WebForms

Partial Public Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills DataGrid1 with one of several lists tied to the current site, chosen by
    ''' SiteDatagridType, then sets the paging and row-count labels. Every query aliases its columns
    ''' C1 to C5, so the same five grid columns serve every list. An unknown type leaves myTable
    ''' unopened, so reading its RecordCount fails and, with tracing off, the method ends at fin.
    ''' </summary>
    Public Sub BindData(ByVal SiteDatagridType As Object)
        'still leaveing this on for most functions.
        'When debugging, need to comment out. When running live need it turn on
        If Session("Tracing") = "False" Then
            ' With tracing "False", any runtime error jumps to fin, which logs it and hides the
            ' grid and labels. With any other value, errors propagate to the caller.
            On Error GoTo fin
        End If

        Dim Col1Name As String
        Dim Col2Name As String
        Dim Col3Name As String
        Dim Col4Name As String
        Dim Col5Name As String
        Dim Col6Name As String

        Dim bound1 As BoundColumn
        Dim bound2 As BoundColumn
        Dim bound3 As BoundColumn
        Dim bound4 As BoundColumn
        Dim buttoncolumn1 As ButtonColumn

        Dim myAdapter As OleDbDataAdapter
        Dim myData As DataSet
        Dim myTable As ADODB.Recordset
        ' Starts as an unopened recordset. It stays that way if SiteDatagridType matches none of
        ' the names below.
        myTable = New ADODB.Recordset

        If SiteDatagridType = "Clear" Then
            ' The Clear request detaches the data source and skips the query. Err is still 0 at
            ' fin, so the grid's visibility and the labels are left as they were.
            DataGrid1.Dispose()
            DataGrid1.DataSource = Nothing
            GoTo fin
        End If

        Dim Biz As Object
        ' Each branch below passes, in order, the table, an aliased field list, a condition, a row
        ' cap, an ordering, and the caller's login type, login ID and session ID.
        Biz = CreateObject("EasyAccess.biz")

        If SiteDatagridType = "Attachments" Then
            ' Attachments, attributes, journal entries, audit rows and associations are keyed by
            ' Session("RecordLockSiteID"), which is appended unquoted as a number. For example, 17
            ' gives "EAModuleID = 17". Attachments, attributes, journal entries and the Site
            ' search cap rows at 9999. The other lists use Session("MaxRows").
            myTable = Biz.EAGet("Attachments", "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", "EAModule = 'Site' and EAModuleID = " & Session("RecordLockSiteID"), 9999, "Comments Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Header texts are application-level entries keyed by language plus label. With
            ' Session("Language") set to "English", this reads the key "English AttachmentID".
            Col1Name = Application.Item(Session("Language") & " AttachmentID")
            Col2Name = Application.Item(Session("Language") & " Comment")
            Col3Name = Application.Item(Session("Language") & " File Name")
            Col4Name = Application.Item(Session("Language") & " File Date")
            Col5Name = Application.Item(Session("Language") & " File Size")
            ' This is not a column. It becomes the first column's CommandName, so a click on an
            ' attachment ID is raised as the command "AttachmentID_Click".
            Col6Name = "AttachmentID_Click"
        End If

        If SiteDatagridType = "Attributes" Then
            myTable = Biz.EAGet("Attribute", "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", "EAModule = 'Site' and EAModuleID = " & Session("RecordLockSiteID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " AttributeID")
            Col2Name = Application.Item(Session("Language") & " Attribute")
            Col3Name = Application.Item(Session("Language") & " Value")
            Col4Name = Application.Item(Session("Language") & " Submitter")
            Col5Name = Application.Item(Session("Language") & " CreateDate")
            Col6Name = "AttributeID_Click"
        End If

        If SiteDatagridType = "Site" Then
            ' The whole condition comes from Session("SiteSearchCriteria"), which this method does
            ' not build. A missing or empty value is passed on as is.
            myTable = Biz.EAGet("Site", "SiteID as C1, SiteName as C2, StreetAddress as C3, City as C4, Phone as C5", Session("SiteSearchCriteria"), 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Col1Name = Application.Item(Session("Language") & " SiteID")
            Col2Name = Application.Item(Session("Language") & " Site Name")
            Col3Name = Application.Item(Session("Language") & " Street Address")
            Col4Name = Application.Item(Session("Language") & " City")
            Col5Name = Application.Item(Session("Language") & " Phone")
            Col6Name = "SiteID_Click"
        End If

        If SiteDatagridType = "JournalEntries" Then
            ' The fifth column is an empty literal with an empty header. Entries are listed with
            ' the highest ID first.
            myTable = Biz.EAGet("JournalEntry", "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", "EAModule = 'Site' and EAModuleID = " & Session("RecordLockSiteID"), 9999, "JournalEntryID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " JournalEntryID")
            Col2Name = Application.Item(Session("Language") & " Journal Entry")
            Col3Name = Application.Item(Session("Language") & " Agent")
            Col4Name = Application.Item(Session("Language") & " Entry Date")
            Col5Name = ""
            Col6Name = "JournalEntryID_Click"
        End If

        If SiteDatagridType = "Open Incidents" Then
            ' Only the concatenation operator differs: "MSSQL" uses +, and any other version uses
            ' ||. Either way, FirstName Ann and LastName Lee give "Ann Lee" in C2.
            If Session("Version") = "MSSQL" Then
                ' These lists filter on the Name text box as it reads at bind time, not on the
                ' record ID. Single quotes are doubled, so O'Hare becomes Site = 'O''Hare'.
                myTable = Biz.EAGet("Incident", "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "Site = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                myTable = Biz.EAGet("Incident", "IncidentID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", "Site = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            Col1Name = Application.Item(Session("Language") & " IncidentID")
            Col2Name = Application.Item(Session("Language") & " Contact")
            Col3Name = Application.Item(Session("Language") & " Status")
            Col4Name = Application.Item(Session("Language") & " Priority")
            Col5Name = Application.Item(Session("Language") & " Summary")
            Col6Name = "IncidentID_Click"
        End If

        If SiteDatagridType = "Change Requests" Then
            If Session("Version") = "MSSQL" Then
                myTable = Biz.EAGet("Change", "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "Site = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                myTable = Biz.EAGet("Change", "ChangeID as C1, FirstName || ' ' || LastName as C2, Status as C3, Priority as C4, Summary as C5", "Site = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            Col1Name = Application.Item(Session("Language") & " ChangeID")
            Col2Name = Application.Item(Session("Language") & " Contact")
            Col3Name = Application.Item(Session("Language") & " Status")
            Col4Name = Application.Item(Session("Language") & " Priority")
            Col5Name = Application.Item(Session("Language") & " Summary")
            Col6Name = "ChangeID_Click"
        End If

        If SiteDatagridType = "Projects" Then
            ' Projects match on the SiteName column instead of Site.
            myTable = Biz.EAGet("Project", "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", "SiteName = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed')", Session("MaxRows"), "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " ProjectID")
            Col2Name = Application.Item(Session("Language") & " Status")
            Col3Name = Application.Item(Session("Language") & " Priority")
            Col4Name = Application.Item(Session("Language") & " Manager")
            Col5Name = Application.Item(Session("Language") & " Comment")
            Col6Name = "ProjectID_Click"
        End If

        If SiteDatagridType = "Assets" Then
            myTable = Biz.EAGet("Asset", "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", "Site = '" & Replace(Name.Text, "'", "''") & "' and AssetID > 0", Session("MaxRows"), "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " AssetID")
            Col2Name = Application.Item(Session("Language") & " Asset")
            Col3Name = Application.Item(Session("Language") & " Owner")
            Col4Name = Application.Item(Session("Language") & " Location")
            Col5Name = Application.Item(Session("Language") & " Comment")
            Col6Name = "AssetID_Click"
        End If

        If SiteDatagridType = "Audit" Then
            ' Audit rows match on an ID column rather than EAModuleID, and are listed oldest
            ' first.
            myTable = Biz.EAGet("Audit", "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", "EAModule = 'Site' and ID = " & Session("RecordLockSiteID"), Session("MaxRows"), "AuditDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " AuditField")
            Col2Name = Application.Item(Session("Language") & " AgentID")
            Col3Name = Application.Item(Session("Language") & " BeforeValue")
            Col4Name = Application.Item(Session("Language") & " AfterValue")
            Col5Name = Application.Item(Session("Language") & " AuditDate")
            Col6Name = "AuditID_Click"
        End If

        If SiteDatagridType = "Categorizations" Then
            ' Product, Version, Platform and DB are shown under the Tier1 to Tier4 headers. No
            ' status filter applies to this list.
            myTable = Biz.EAGet("Categorizations", "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", "Site = '" & Replace(Name.Text, "'", "''") & "'", Session("MaxRows"), "CategorizationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " CategorizationID")
            Col2Name = Application.Item(Session("Language") & " Tier1")
            Col3Name = Application.Item(Session("Language") & " Tier2")
            Col4Name = Application.Item(Session("Language") & " Tier3")
            Col5Name = Application.Item(Session("Language") & " Tier4")
            Col6Name = "CategorizationID_Click"
        End If

        If SiteDatagridType = "Associations" Then
            ' The field list carries its own from, where and union select. Rows where this site is
            ' the associated module show the primary type, and rows where the site is the main
            ' module show the secondary type. The condition argument supplies the second half's
            ' filter.
            myTable = Biz.EAGet("Association", "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5 from Association where (AssociatedEAModule = 'Site' and AssociatedEAModuleID = " & Session("RecordLockSiteID") & ") union select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", "(EAModule = 'Site' and EAModuleID = " & Session("RecordLockSiteID") & ")", Session("MaxRows"), "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Col1Name = Application.Item(Session("Language") & " AssociationID")
            Col2Name = Application.Item(Session("Language") & " Association Type")
            Col3Name = Application.Item(Session("Language") & " EAModule")
            Col4Name = Application.Item(Session("Language") & " EAModule ID")
            Col5Name = Application.Item(Session("Language") & " Status")
            Col6Name = "AssociationID_Click"
        End If

        'COUNT Number of rows returned. 20150119
        Dim RowCount As Object
        Dim FirstRowNum As Integer
        Dim LastRowNum As Integer


        ' ADO reports -1 when it cannot count the rows. That value also passes both page-reset
        ' checks below.
        RowCount = myTable.RecordCount

        'Change search results sort column and sort order.
        '20110414
        If IsNothing(Session("SiteSearchSortOrder")) Then
            ' These are the defaults on first use: ascending by C1, with column 0, the ID button
            ' column, shaded.
            Session.Add("SiteSearchSortOrder", "Asc")
        End If
        If IsNothing(Session("SiteSearchSortColumn")) Then
            Session.Add("SiteSearchSortColumn", "C1")
        End If

        If IsNothing(Session("SiteSearchSortColumnNumber")) Then
            Session.Add("SiteSearchSortColumnNumber", 0)
        End If
        ' The defaults give "C1 Asc", and a stored column "C3" with order "Desc" gives "C3 Desc".
        ' This ordering is applied before the rows are copied, so it decides the grid order rather
        ' than the query's own ordering.
        myTable.Sort = (Session("SiteSearchSortColumn") & " " & Session("SiteSearchSortOrder"))
        'End 20110414

        'Before re-binding DataGrid, set CurrentPageIndex to 0. Otherwise, if some user clicks on page 4 and
        'goes back to search, it will display no rows because Datagrid will try to display 4th page of the 
        'finished search (if the finished search has less than 3 pages, DataGrid will not find it).
        '20110414
        If RowCount <= 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        'display only 20 rows per page
        myAdapter = New OleDbDataAdapter()
        myData = New DataSet()
        ' Copies the recordset's rows into a DataTable named "Results". It is the only table in
        ' myData, which is why Tables(0) is bound below.
        myAdapter.Fill(myData, myTable, "Results")

        ' Columns are rebuilt on every bind because the headers and command name depend on the
        ' list type. There are always five, at indexes 0 to 4.
        DataGrid1.Columns.Clear()
        buttoncolumn1 = New ButtonColumn
        buttoncolumn1.HeaderText = Col1Name
        buttoncolumn1.DataTextField = "C1"
        '20110113 BUGID:100006902
        'Due to the column which is clicked is bound to datagrid's on update event based on column name (index),
        'we have also to give a name to this column. 
        buttoncolumn1.SortExpression = "C1"
        buttoncolumn1.CommandName = Col6Name
        buttoncolumn1.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(buttoncolumn1)

        bound1 = New BoundColumn
        bound1.HeaderText = Col2Name
        bound1.DataField = "C2"
        '20110414
        bound1.SortExpression = "C2"
        DataGrid1.Columns.Add(bound1)

        bound2 = New BoundColumn
        bound2.HeaderText = Col3Name
        bound2.DataField = "C3"
        '20110414
        bound2.SortExpression = "C3"
        DataGrid1.Columns.Add(bound2)

        bound3 = New BoundColumn
        bound3.HeaderText = Col4Name
        bound3.DataField = "C4"
        '20110414
        bound3.SortExpression = "C4"
        DataGrid1.Columns.Add(bound3)

        bound4 = New BoundColumn
        bound4.HeaderText = Col5Name
        bound4.DataField = "C5"
        '20110414
        'Projects, open incidents, change requests and assets datagrids do not have sortExpression for C5
        'We should not give extra sort expression to these ones. So, give header bar sort expression if these
        'datagrids are not re-binding.
        If SiteDatagridType <> "Projects" And SiteDatagridType <> "Open Incidents" _
                And SiteDatagridType <> "Change Requests" And SiteDatagridType <> "Assets" Then
            ' Without a sort expression, the fifth header in those four grids is plain text rather
            ' than a sort link.
            bound4.SortExpression = "C5"
        End If
        DataGrid1.Columns.Add(bound4)

        If RowCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = myData.Tables(0)
        DataGrid1.DataBind()
        ' When no rows are bound, the grid and the page label are hidden and the count text is
        ' blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else

            ' For example, page index 1 of 5, with the labels "Viewing Page" and "Of", reads
            ' "Viewing Page 2 Of 5".
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White

            DataGrid1.Visible = True

            ' This assumes 20 rows per page. Page index 2 gives row 41, and 7 items on that page
            ' give "41-47", shown against the full RowCount.
            FirstRowNum = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastRowNum = FirstRowNum + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " _
                   & FirstRowNum & "-" & LastRowNum & " " _
                   & Application(Session("Language") & " Of") & " " & RowCount
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        myAdapter.Dispose()

        Biz = Nothing

        If Not IsNothing(Session("SitePageIndex")) Then
            ' This is applied after DataBind, so it governs the next bind of the grid rather than
            ' the rows just bound.
            DataGrid1.CurrentPageIndex = Session("SitePageIndex")
        End If

        '20110414
        DataGrid1.Columns(Session("SiteSearchSortColumnNumber")).HeaderStyle.BackColor = Drawing.Color.Gainsboro
        ' Together with the header line above, this shades the column whose index is stored in
        ' SiteSearchSortColumnNumber. An index outside 0 to 4 raises an error, which goes to fin
        ' when tracing is off.
        DataGrid1.Columns(Session("SiteSearchSortColumnNumber")).ItemStyle.BackColor = Drawing.Color.Gainsboro
fin:
        ' fin is also reached on normal completion, so only a nonzero Err marks a failure. The
        ' logged message names the list type, for example "Site.BindData (Assets): ", followed by
        ' the error number and description.
        If Err.Number <> 0 Then
            System.Diagnostics.Trace.TraceError("Site.BindData (" & CStr(SiteDatagridType) & "): " & Err.Number & " " & Err.Description)
            DataGrid1.Visible = False
            PageLabel1.Visible = False
            NumFoundLabel.Text = ""
        End If
    End Sub
End Class
