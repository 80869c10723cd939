Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Data.OleDb
Imports System.Web.mail
Imports System.Security.Cryptography
Imports System.Net.Dns
Imports System.Runtime.InteropServices.Marshal

Partial Class Contact
    Inherits System.Web.UI.Page


#Region " Bind Data "

	''' <summary>
	''' Fills DataGrid1 with one list tied to the current contact, chosen by the type string:
	''' attachments, attributes, journal entries, open incidents, change requests, projects, assets,
	''' audit rows, categorizations, associations, or a contact search. Each branch asks the
	''' EasyAccess.biz object's EAGet for an ADO recordset with five columns aliased C1 to C5, and
	''' sets matching localised headers and a button command name, so the grid code after the
	''' branches is the same for every type. The sort kept in session is applied to the recordset,
	''' and an OleDbDataAdapter copies it into a DataSet. The grid columns are then rebuilt and
	''' bound at the page index kept in session, and the page and count labels are set. Passing
	''' "Clear" returns before anything is queried.
	''' </summary>
	Public Sub BindData(ContactDatagridType)

		' Errors jump to PROC_ERR only while tracing is off. With tracing on, they propagate to
		' the caller.
		If Session("Tracing") = "False" Then
			On Error GoTo PROC_ERR
		End If

		Dim SearchDatagridTable As ADODB.Recordset = New ADODB.Recordset
		Dim HeaderColumn1Label As String
		Dim HeaderColumn2Label As String
		Dim HeaderColumn3Label As String
		Dim HeaderColumn4Label As String
		Dim HeaderColumn5Label As String
		Dim ButtonColumnCommand As String
		Dim SearchDatagridAdapter As OleDbDataAdapter
		Dim SearchDatasetCommand As DataSet
		Dim BoundColumn1 As BoundColumn
		Dim BoundColumn2 As BoundColumn
		Dim BoundColumn3 As BoundColumn
		Dim BoundColumn4 As BoundColumn
		Dim BoundColumn5 As BoundColumn
		Dim ButtonColumn1 As ButtonColumn
		Dim TotalRecords
		Dim PageLowerBound As Integer
		Dim PageUpperBound As Integer

		If ContactDatagridType = "Clear" Then
			Exit Sub
		End If

		' Created after the Clear check, so that case never creates the business object. The
		' reference is released in PROC_ERR.
		Dim Biz = CreateObject("EasyAccess.biz")

		If ContactDatagridType = "Attachments" Then
			' Types tied to the loaded record append Session("RecordLockContactID") unquoted to
			' the filter, so it must hold the contact's ID. This branch caps rows at 9999 rather
			' than Session("MaxRows").
			SearchDatagridTable = Biz.EAGet("Attachments", "AttachmentID as C1, Comments as C2, FileName as C3, FileDate as C4, FileSize as C5", "EAModule = 'Contact' and EAModuleID = " & Session("RecordLockContactID"), 9999, "Comments Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " AttachmentID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Comment")
			HeaderColumn3Label = Application("Item")(Session("Language") & " File Name")
			HeaderColumn4Label = Application("Item")(Session("Language") & " File Date")
			HeaderColumn5Label = Application("Item")(Session("Language") & " File Size")
			ButtonColumnCommand = "AttachmentID_Click"
		End If

		If ContactDatagridType = "Attributes" Then
			SearchDatagridTable = Biz.EAGet("Attribute", "AttributeID as C1, Attribute as C2, AttributeValue as C3, Submitter as C4, CreateDate as C5", "EAModule = 'Contact' and EAModuleID = " & Session("RecordLockContactID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " AttributeID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Attribute")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Value")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Submitter")
			HeaderColumn5Label = Application("Item")(Session("Language") & " CreateDate")
			ButtonColumnCommand = "AttributeID_Click"
		End If

		If ContactDatagridType = "Contact" Or ContactDatagridType = "Company" Then
			' The whole filter is Session("ContactSearchCriteria"), which must be stored before
			' this call. C1 is the database key and C2 the contact's ID.
			SearchDatagridTable = Biz.EAGet("Contact", "Contact_ID as C1,  ContactID as C2, FirstName + ' ' + LastName as C3, City as C4, Phone as C5", Session("ContactSearchCriteria"), 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " DBID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " ContactID")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Name")
			HeaderColumn4Label = Application("Item")(Session("Language") & " City")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Phone")
			ButtonColumnCommand = "ContactID_Click"
		End If

		If ContactDatagridType = "JournalEntries" Then
			' C5 is an empty literal and its header is blank, so the fifth column shows nothing
			' for journal entries. The newest entries come first.
			SearchDatagridTable = Biz.EAGet("JournalEntry", "JournalEntryID as C1, JournalEntry as C2, Agent as C3, JournalEntryDate as C4, '' as C5", "EAModule = 'Contact' and EAModuleID = " & Session("RecordLockContactID"), 9999, "JournalEntryID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " JournalEntryID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Journal Entry")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Agent")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Entry Date")
			HeaderColumn5Label = ""
			ButtonColumnCommand = "JournalEntryID_Click"
		End If

		If ContactDatagridType = "Open Incidents" Then
			' Matches on the ContactID and LastName text boxes, doubling single quotes so a quote
			' in the text stays inside the SQL literal. Closed and Resolved incidents are left
			' out.
			SearchDatagridTable = Biz.EAGet("Incident", "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "ContactID = '" & Replace(ContactID.Text, "'", "''") & "' And LastName = '" & Replace(LastName.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " IncidentID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Contact")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Status")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Priority")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Summary")
			ButtonColumnCommand = "IncidentID_Click"
		End If

		If ContactDatagridType = "Change Requests" Then
			SearchDatagridTable = Biz.EAGet("Change", "ChangeID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "ContactID = '" & Replace(ContactID.Text, "'", "''") & "' And (Status <> 'Closed' and Status <> 'Cancelled' and Status <> 'Completed') and ChangeID > 0", Session("MaxRows"), "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " ChangeID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Contact")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Status")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Priority")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Summary")
			ButtonColumnCommand = "ChangeID_Click"
		End If

		If ContactDatagridType = "Projects" Then
			' Projects, and assets below, are found by an Owner equal to the ContactID text box.
			SearchDatagridTable = Biz.EAGet("Project", "ProjectID as C1, Status as C2, Priority as C3, Manager as C4, Comments as C5", "Owner = '" & Replace(ContactID.Text, "'", "''") & "' ", Session("MaxRows"), "ProjectID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " ProjectID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Status")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Priority")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Manager")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Comment")
			ButtonColumnCommand = "ProjectID_Click"
		End If

		If ContactDatagridType = "Assets" Then
			SearchDatagridTable = Biz.EAGet("Asset", "AssetID as C1, Asset as C2, Owner as C3, Location as C4, Comments as C5", "Owner = '" & Replace(ContactID.Text, "'", "''") & "' And AssetID > 0", Session("MaxRows"), "AssetID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " AssetID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Asset")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Owner")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Location")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Comment")
			ButtonColumnCommand = "AssetID_Click"
		End If

		If ContactDatagridType = "Audit" Then
			SearchDatagridTable = Biz.EAGet("Audit", "AuditField as C1, AgentID as C2, BeforeValue as C3, AfterValue as C4, AuditDate as C5", "EAModule = 'Contact' and ID = " & Session("RecordLockContactID"), Session("MaxRows"), "AuditDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " AuditField")
			HeaderColumn2Label = Application("Item")(Session("Language") & " AgentID")
			HeaderColumn3Label = Application("Item")(Session("Language") & " BeforeValue")
			HeaderColumn4Label = Application("Item")(Session("Language") & " AfterValue")
			HeaderColumn5Label = Application("Item")(Session("Language") & " AuditDate")
			ButtonColumnCommand = "AuditID_Click"
		End If

		If ContactDatagridType = "Categorizations" Then
			' Matched on the first and last name text boxes rather than an ID. The Product,
			' Version, Platform and DB values are shown under the Tier1 to Tier4 headers.
			SearchDatagridTable = Biz.EAGet("Categorizations", "CategorizationID as C1, Product as C2, Version as C3, Platform as C4, DB as C5", "FirstName = '" & Replace(FirstName.Text, "'", "''") & "' And LastName = '" & Replace(LastName.Text, "'", "''") & "'", Session("MaxRows"), "CategorizationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " CategorizationID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Tier1")
			HeaderColumn3Label = Application("Item")(Session("Language") & " Tier2")
			HeaderColumn4Label = Application("Item")(Session("Language") & " Tier3")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Tier4")
			ButtonColumnCommand = "CategorizationID_Click"
		End If

		If ContactDatagridType = "Associations" Then
			' The field argument carries its own from, where and union select, so the query reads
			' as two selects joined by a union. The first half covers rows where this contact is
			' the associated side. The second half, whose where is the filter argument, covers
			' rows where it is the primary side and reports SecondaryAssociationType and the other
			' end's module and ID.
			SearchDatagridTable = Biz.EAGet("Association", "AssociationID as C1, PrimaryAssociationType as C2, EAModule as C3, EAModuleID as C4, Status as C5 from Association where (AssociatedEAModule = 'Contact' and AssociatedEAModuleID = " & Session("RecordLockContactID") & ") union select AssociationID as C1, SecondaryAssociationType as C2, AssociatedEAModule as C3, AssociatedEAModuleID as C4, Status as C5", "(EAModule = 'Contact' and EAModuleID = " & Session("RecordLockContactID") & ")", Session("MaxRows"), "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			HeaderColumn1Label = Application("Item")(Session("Language") & " AssociationID")
			HeaderColumn2Label = Application("Item")(Session("Language") & " Association Type")
			HeaderColumn3Label = Application("Item")(Session("Language") & " EAModule")
			HeaderColumn4Label = Application("Item")(Session("Language") & " EAModule ID")
			HeaderColumn5Label = Application("Item")(Session("Language") & " Status")
			ButtonColumnCommand = "AssociationID_Click"
		End If

		' Count of the full result, not of one page. It feeds the page resets and the total shown
		' in NumFoundLabel.
		TotalRecords = SearchDatagridTable.RecordCount()
		' See if there is a current sort order and if not set one
		If IsNothing(Session("ContactSearchSortOrder")) Then
			Session.Add("ContactSearchSortOrder", "Asc")
		End If
		' See if there is a current sort column and if not set one
		If IsNothing(Session("ContactSearchSortColumn")) Then
			Session.Add("ContactSearchSortColumn", "C1")
		End If
		' See if there is a current sort column number and if not set one
		If IsNothing(Session("ContactSearchSortColumnNumber")) Then
			' The column number indexes DataGrid1.Columns and picks the highlighted column at the
			' end. For Contact and Company, index 0 is the hidden key column.
			Session.Add("ContactSearchSortColumnNumber", 0)
		End If
		' Set the sort according to the sort column and sort order
		SearchDatagridTable.Sort = Session("ContactSearchSortColumn") & " " & Session("ContactSearchSortOrder")
		' Then if the total number of records is less than or equal to 20  then set the page to 0 (first page)
		If TotalRecords <= 20 Then
			' The bounds below assume 20 rows per page, so 20 or fewer rows fit on one page.
			' Without this reset, an index left from a larger result could point past the end.
			DataGrid1.CurrentPageIndex = 0
		End If
		SearchDatagridAdapter = New OleDbDataAdapter()
		SearchDatasetCommand = New DataSet()
		' Fill copies the ADO recordset into a DataTable named Results. The sort was applied
		' first, so rows arrive in the session sort order.
		SearchDatagridAdapter.Fill(SearchDatasetCommand, SearchDatagridTable, "Results")
		' Columns are rebuilt on every call because each type has its own headers and button
		' command.
		DataGrid1.Columns.Clear()

		If ContactDatagridType = "Contact" Or ContactDatagridType = "Company" Then
			' For contacts and companies, a hidden copy of C1 comes first and shifts every visible
			' column one index right. For other types the button column is index 0, so for
			' attachments the file name (C3) sits in cell 2, which DeleteYes_Click reads.
			BoundColumn5 = New BoundColumn
			BoundColumn5.HeaderText = HeaderColumn1Label
			BoundColumn5.DataField = "C1"
			BoundColumn5.Visible = False
			DataGrid1.Columns.Add(BoundColumn5)
		End If
		ButtonColumn1 = New ButtonColumn
		ButtonColumn1.HeaderText = HeaderColumn1Label
		ButtonColumn1.DataTextField = "C1"
		ButtonColumn1.SortExpression = "C1"
		' A click on the C1 link reports this name, for example AttachmentID_Click, as its
		' command.
		ButtonColumn1.CommandName = ButtonColumnCommand
		ButtonColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
		DataGrid1.Columns.Add(ButtonColumn1)

		BoundColumn1 = New BoundColumn
		BoundColumn1.HeaderText = HeaderColumn2Label
		BoundColumn1.DataField = "C2"
		BoundColumn1.SortExpression = "C2"
		DataGrid1.Columns.Add(BoundColumn1)

		BoundColumn2 = New BoundColumn
		BoundColumn2.HeaderText = HeaderColumn3Label
		BoundColumn2.DataField = "C3"
		BoundColumn2.SortExpression = "C3"
		DataGrid1.Columns.Add(BoundColumn2)

		BoundColumn3 = New BoundColumn
		BoundColumn3.HeaderText = HeaderColumn4Label
		BoundColumn3.DataField = "C4"
		BoundColumn3.SortExpression = "C4"
		DataGrid1.Columns.Add(BoundColumn3)

		BoundColumn4 = New BoundColumn
		BoundColumn4.HeaderText = HeaderColumn5Label
		BoundColumn4.DataField = "C5"
		' These four types give C5 no sort expression, so its header is not a sort link.
		If ContactDatagridType <> "Projects" And ContactDatagridType <> "Open Incidents" And ContactDatagridType <> "Change Requests" And ContactDatagridType <> "Assets" Then
			BoundColumn4.SortExpression = "C5"
		End If
		DataGrid1.Columns.Add(BoundColumn4)

		' Set the current page
		If Not IsNothing(Session("ContactPageIndex")) Then
			' A stored page index overrides the earlier reset. The next check resets only below 20
			' rows, so with exactly 20 rows the stored index is kept.
			DataGrid1.CurrentPageIndex = Session("ContactPageIndex")
		End If
		If TotalRecords < 20 Then
			DataGrid1.CurrentPageIndex = 0
		End If
		DataGrid1.DataSource = SearchDatasetCommand.Tables(0)
		DataGrid1.DataBind()
		' An empty result hides the grid and the page label and clears the count.
		If DataGrid1.Items.Count = 0 Then
			PageLabel1.Visible = False
			DataGrid1.Visible = False
			NumFoundLabel.Text = ""
		Else
			PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application("Item")(Session("Language") & " Of") & " " & DataGrid1.PageCount
			PageLabel1.Visible = True
			DataGrid1.Visible = True
			PageLabel1.ForeColor = System.Drawing.Color.White
			' Bounds are 1-based row numbers. On page index 2 with 7 rows shown, the lower bound
			' is 3*20-19 = 41 and the upper is 41+7-1 = 47, displayed as 41-47 of the total.
			PageLowerBound = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
			PageUpperBound = PageLowerBound + DataGrid1.Items.Count - 1
			NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & PageLowerBound & "-" & PageUpperBound & " " & Application("Item")(Session("Language") & " Of") & " " & TotalRecords
			NumFoundLabel.ForeColor = System.Drawing.Color.White
		End If

		' Change backcolor of column used for sorting to Gainsboro
		DataGrid1.Columns(Session("ContactSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
		' Both the header and the cells of the sort column get the highlight. The stored index
		' must fall within the rebuilt column count: five, or six for contacts and companies.
		DataGrid1.Columns(Session("ContactSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

' Reached after normal completion too. A trapped error lands here with only this cleanup and no
' message. The adapter is disposed, a recordset whose State is not 0 (closed) is closed, and both
' references are dropped.
PROC_ERR:
		If Not SearchDatagridAdapter Is Nothing Then
			SearchDatagridAdapter.Dispose()
		End If
		If Not SearchDatagridTable Is Nothing Then
			If SearchDatagridTable.State <> 0 Then
				SearchDatagridTable.Close()
			End If
			SearchDatagridTable = Nothing
		End If
		If Not Biz Is Nothing Then
			Biz = Nothing
		End If

	End Sub

#End Region

End Class
