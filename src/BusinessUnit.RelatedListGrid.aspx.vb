Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class BusinessUnit
    Inherits System.Web.UI.Page

    '********************************************************************************
    'Code behind for BusinessUnit.aspx
    '********************************************************************************

    '********************************************************************************
    ' BindData 
    ' 
    ' In: BusinessUnitDatagridType, determines which datagrid needs to be bound
    '
    ' Binds the sql results to the datagrid.
    '********************************************************************************

    Public Sub BindData(ByVal BusinessUnitDatagridType)
        Dim ColHead1 As String
        Dim ColHead2 As String
        Dim ColHead3 As String
        Dim ColHead4 As String
        Dim ColHead5 As String
        Dim LinkColumnName As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim ds As New DataSet

        'If we are clearing the contents of the datagrid then clear the datagrid and return 
        If BusinessUnitDatagridType = "Clear" Then
            DataGrid1.Dispose()
            DataGrid1.DataSource = Nothing
            DataGrid1.Visible = False
            Exit Sub
        End If

        '***************************************************************************************
        'This section sets default values for sort variables based on the search option selected
        '***************************************************************************************

        'If there is no search sort order set then set it to the default which is ascending
        If IsNothing(Session("BusinessUnitSearchSortOrder")) Then
            Session.Add("BusinessUnitSearchSortOrder", "Asc")
        End If

        'If there is no search sort column set then set it to the default which is the first column
        If IsNothing(Session("BusinessUnitSearchSortColumn")) Then
            Session.Add("BusinessUnitSearchSortColumn", "C1")
        End If

        'If there is no search sort column number set then set it to the default which is the fisrt column
        If IsNothing(Session("BusinessUnitSearchSortColumnNumber")) Then
            Session.Add("BusinessUnitSearchSortColumnNumber", 0)
        End If

        'Create an instance of the DataLayer DLL
        Dim BizObject = CreateObject("BizClass.NET")

        Dim col, col2, col3, col4 As BoundColumn
        Dim col6 As ButtonColumn

        '**************************************
        'Attachment search
        '**************************************

        If BusinessUnitDatagridType = "Attachments" Then

            'Get all of the Attachments that match the BusinessUnit or ID
            ds = BizObject.EAGet("Attachments", _
                                          "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", _
                                          "EAModule = 'BusinessUnit' and EAModuleID = " & Session("RecordLockBusinessUnitID"), _
                                          9999, _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " AttachmentID")
            ColHead2 = Application(Session("Language") & " Comment")
            ColHead3 = Application(Session("Language") & " File Name")
            ColHead4 = Application(Session("Language") & " File Date")
            ColHead5 = Application(Session("Language") & " File Size")
            LinkColumnName = "AttachmentID_Click"
        End If

        '**************************************
        'Attribute search
        '**************************************

        If BusinessUnitDatagridType = "Attributes" Then

            'Get all of the Attributes that match the BusinessUnit or the ID 
            ds = BizObject.EAGet("Attribute", _
                                          "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", _
                                          "EAModule = 'BusinessUnit' and EAModuleID = " & Session("RecordLockBusinessUnitID"), _
                                           9999, _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " AttributeID")
            ColHead2 = Application(Session("Language") & " Attribute")
            ColHead3 = Application(Session("Language") & " Value")
            ColHead4 = Application(Session("Language") & " Submitter")
            ColHead5 = Application(Session("Language") & " CreateDate")
            LinkColumnName = "AttributeID_Click"
        End If

        '**************************************
        'BusinessUnits search
        '**************************************

        If BusinessUnitDatagridType = "BusinessUnit" Then

            'Get all of the Business Units that match what was searched for
            ds = BizObject.EAGet("BusinessUnit", _
                                          "BusinessUnitID as C1, BusinessUnitName as C2, StreetAddress as C3, City as C4, Phone as C5", _
                                          Session("BusinessUnitSearchCriteria"), _
                                          9999, _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " BusinessUnitID")
            ColHead2 = Application(Session("Language") & " BusinessUnitName")
            ColHead3 = Application(Session("Language") & " Street Address")
            ColHead4 = Application(Session("Language") & " City")
            ColHead5 = Application(Session("Language") & " Phone")
            LinkColumnName = "BusinessUnitID_Click"
        End If

        '**************************************
        'Journal Entry search
        '**************************************

        If BusinessUnitDatagridType = "JournalEntries" Then

            'Get all of the JournalEntries that match the BusinessUnit with the specified ID
            ds = BizObject.EAGet("JournalEntry", _
                                      "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", _
                                      "EAModule = 'BusinessUnit' And EAModuleID = " & Session("RecordLockBusinessUnitID"), _
                                      9999, _
                                      Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            ColHead1 = Application(Session("Language") & " JournalEntryID")
            ColHead2 = Application(Session("Language") & " Journal Entry")
            ColHead3 = Application(Session("Language") & " Agent")
            ColHead4 = Application(Session("Language") & " Entry Date")
            ColHead5 = ""
            LinkColumnName = "JournalEntryID_Click"
        End If

        '**************************************
        'Open Incidents search
        '**************************************

        If BusinessUnitDatagridType = "Open Incidents" Then

            'Get all of the Incidents that match the BusinessUnit
            ds = BizObject.EAGet("Incident", _
                                          "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                                          "BusinessUnit = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", _
                                           Session("MaxRows"), _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            ColHead1 = Application(Session("Language") & " IncidentID")
            ColHead2 = Application(Session("Language") & " Contact")
            ColHead3 = Application(Session("Language") & " Status")
            ColHead4 = Application(Session("Language") & " Priority")
            ColHead5 = Application(Session("Language") & " Summary")
            LinkColumnName = "IncidentID_Click"
        End If

        '**************************************
        'Change Requests search
        '**************************************

        If BusinessUnitDatagridType = "Change Requests" Then

            'Get all of the ChangeRequests that match the business unit
            ds = BizObject.EAGet("Change", _
                                          "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", _
                                          "BusinessUnit = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", _
                                           Session("MaxRows"), _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " ChangeID")
            ColHead2 = Application(Session("Language") & " Contact")
            ColHead3 = Application(Session("Language") & " Status")
            ColHead4 = Application(Session("Language") & " Priority")
            ColHead5 = Application(Session("Language") & " Summary")
            LinkColumnName = "ChangeID_Click"
        End If

        '**************************************
        'Projects search
        '**************************************

        If BusinessUnitDatagridType = "Projects" Then

            'Get all of the projects that match the BusinessUnit
            ds = BizObject.EAGet("Project", _
                                          "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", _
                                          "BusinessUnitName = '" & Replace(Name.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed')", _
                                          Session("MaxRows"), _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " ProjectID")
            ColHead2 = Application(Session("Language") & " Status")
            ColHead3 = Application(Session("Language") & " Priority")
            ColHead4 = Application(Session("Language") & " Manager")
            ColHead5 = Application(Session("Language") & " Comment")
            LinkColumnName = "ProjectID_Click"
        End If

        '**************************************
        'Asset search
        '**************************************

        If BusinessUnitDatagridType = "Assets" Then

            'Get all of the Assets that match the BusinessUnit
            ds = BizObject.EAGet("Asset", _
                                          "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", _
                                          "BusinessUnit = '" & Replace(Name.Text, "'", "''") & "' and AssetID > 0", _
                                           Session("MaxRows"), _
                                          Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " AssetID")
            ColHead2 = Application(Session("Language") & " Asset")
            ColHead3 = Application(Session("Language") & " Owner")
            ColHead4 = Application(Session("Language") & " Location")
            ColHead5 = Application(Session("Language") & " Comment")
            LinkColumnName = "AssetID_Click"
        End If

        '**************************************
        'Audits search
        '**************************************

        If BusinessUnitDatagridType = "Audit" Then

            'Get all of the  audits for the BusinessUnit record with the ID
            ds = BizObject.EAGet("Audit", _
                                  "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", _
                                  "EAModule = 'BusinessUnit' and ID = " & Session("RecordLockBusinessUnitID"), _
                                  Session("MaxRows"), _
                                  Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            ColHead1 = Application(Session("Language") & " AuditField")
            ColHead2 = Application(Session("Language") & " AgentID")
            ColHead3 = Application(Session("Language") & " BeforeValue")
            ColHead4 = Application(Session("Language") & " AfterValue")
            ColHead5 = Application(Session("Language") & " AuditDate")
            LinkColumnName = "AuditID_Click"
        End If

        '**************************************
        'Categorizations search
        '**************************************

        If BusinessUnitDatagridType = "Categorizations" Then

            'Get all of the categorizations for the BusinessUnit
            ds = BizObject.EAGet("Categorizations", _
                                "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", _
                                "BusinessUnit = '" & Replace(Name.Text, "'", "''") & "'", _
                                Session("MaxRows"), _
                                Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            ColHead1 = Application(Session("Language") & " CategorizationID")
            ColHead2 = Application(Session("Language") & " Tier1")
            ColHead3 = Application(Session("Language") & " Tier2")
            ColHead4 = Application(Session("Language") & " Tier3")
            ColHead5 = Application(Session("Language") & " Tier4")
            LinkColumnName = "CategorizationID_Click"
        End If


        '**************************************
        'Association search
        '**************************************

        If BusinessUnitDatagridType = "Associations" Then

            'Get all of the assocaitions for the BusinessUnit with that id
            ds = BizObject.EAGet("Association", _
                      "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5 from Association where (AssociatedEAModule = 'BusinessUnit' and AssociatedEAModuleID = " & Session("RecordLockBusinessUnitID") & ")" & " union " & "select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", _
                      "(EAModule = 'BusinessUnit' and EAModuleID = " & Session("RecordLockBusinessUnitID") & ")", _
                      Session("MaxRows"), _
                      Session("BusinessUnitSearchSortColumn") & " " & Session("BusinessUnitSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            ColHead1 = Application(Session("Language") & " AssociationID")
            ColHead2 = Application(Session("Language") & " Association Type")
            ColHead3 = Application(Session("Language") & " EAModule")
            ColHead4 = Application(Session("Language") & " EAModule ID")
            ColHead5 = Application(Session("Language") & " Status")
            LinkColumnName = "AssociationID_Click"
        End If


        Dim RowCount
        RowCount = ds.Tables(0).Rows.Count

        'Get the page index which was stored in the session
        Dim PageNumber
        If Not IsNothing(Session("BusinessUnitPageIndex")) Then

            PageNumber = Session("BusinessUnitPageIndex")

            'Go back to the page index which the user was on
            DataGrid1.CurrentPageIndex = PageNumber

        End If

        'If the number of rows retrieved is 20 or less then reset back to the first page
        If RowCount <= 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.Columns.Clear()
        col6 = New ButtonColumn()

        'The first column will contain our hyperlinks
        col6.HeaderText = ColHead1
        col6.DataTextField = "C1"
        col6.SortExpression = "C1"
        col6.CommandName = LinkColumnName
        col6.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(col6)

        col = New BoundColumn()

        'Second column
        col.HeaderText = ColHead2
        col.DataField = "C2"
        col.SortExpression = "C2"
        DataGrid1.Columns.Add(col)

        col2 = New BoundColumn()

        'Third column
        col2.HeaderText = ColHead3
        col2.DataField = "C3"
        col2.SortExpression = "C3"
        DataGrid1.Columns.Add(col2)

        col3 = New BoundColumn()

        'Fourth column
        col3.HeaderText = ColHead4
        col3.DataField = "C4"
        col3.SortExpression = "C4"
        DataGrid1.Columns.Add(col3)

        col4 = New BoundColumn()

        'Fifth column
        col4.HeaderText = ColHead5
        col4.DataField = "C5"

        'If this search is not projects, open incidents, change requests or assets then add sort expression
        If BusinessUnitDatagridType <> "Projects" And BusinessUnitDatagridType <> "Open Incidents" And BusinessUnitDatagridType <> "Change Requests" And BusinessUnitDatagridType <> "Assets" Then
            col4.SortExpression = "C5"
        End If

        DataGrid1.Columns.Add(col4)

        'If the number of rows retrieved is less than 20 then reset back to the first page
        '20 is the page size. This was done to prevent the user pressing a page number that is higher than
        'the actual number of pages. (For instance, there are 301 records which is 16 pages, but the
        'user is on page 25.) Simply resetting to page one can be confusing to the user. However, only doing
        'this if the record count is 20 or less will more than suffice.
        If RowCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        'If the number of items retrived is 0 then display an appropriate label
        If DataGrid1.Items.Count = 0 Then

            'Hide the page label
            PageLabel1.Visible = False
            PageLabel1.Text = ""

            'Hide the data grid
            DataGrid1.Visible = False

            'Clear "results found" message
            NumFoundLabel.Text = ""
        Else

            'Display "viewing page n of n"
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White

            'Show the data grid
            DataGrid1.Visible = True

            'Calculation for top and bottom number.
            Dim TopNumber As Integer
            Dim BottomNumber As Integer

            TopNumber = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            BottomNumber = TopNumber + DataGrid1.Items.Count - 1

            'Display appropriate text
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & TopNumber & "-" & BottomNumber & " " & Application(Session("Language") & " Of") & " " & RowCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        'Dispose of the dataset
        ds.Dispose()

        'Dispose of the dll
        BizObject = Nothing

        'Highlight the last column sorted
        DataGrid1.Columns(Session("BusinessUnitSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session("BusinessUnitSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

ErrorHandler:
        Exit Sub

    End Sub

End Class
