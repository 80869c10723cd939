' Builds a four-column, paged results grid for a knowledge base association search. It reads the
' saved search criteria and a target module name from session. The module name selects one block
' that checks the user's read permission, names the four source fields (aliased C1 to C4), looks
' up localized column headers and picks a sort order. The COM object "EasyAccess.biz" then returns
' an ADO recordset, which is copied into a DataSet and bound to Datagrid2 with columns built in
' code. The method then fills the page and record-range labels, restores the stored page index and
' highlights a stored row.
Imports System.Data
Imports System.Web.UI                        'Allows Page class
Imports System.Web.UI.WebControls            'Allows references to controls such as Button
Imports System.Web.Mail                      'Allow reference to mail functions
Imports System.Configuration                'Allows access to configuration file entries
Imports ADODB							    'Allow reference to ADO 2.5 type library
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports System

Imports System.Web.UI.WebControls.WebControl
Imports System.Drawing

Partial Public Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

	''' <summary>
	''' Rebuilds Datagrid2 from session state each time it is called. It reads
	''' "KnowledgeBaseAssociationSearchCriteria", "KnowledgeBaseAssociationSearchEAModule",
	''' "MaxRows", "LoginType", "LoginID", "Language", "MsgBoxTitle",
	''' "KnowledgebaseAssociationsDatagrid2PageIndex" and
	''' "KnowledgeBaseHighlightedModuleAssociationID". It writes NumFoundLabel2, PageLabel2 and
	''' ErrorMessage. Its only change to session is removing the module key when a permission check
	''' fails.
	''' </summary>
	Sub BindData2()

		'**********************************************************************
		'*	DESIGN NOTES
		'*	This sub creates a data grid and populates it with a search
		'*  resultset
		'**********************************************************************


		'**Initialize helper biz to nothing
		Dim moHelperComObject

		'***Declare variables
		Dim strSortOrder As Object
		' The four headers are filled by whichever module block matches, and are applied in that
		' order to the C1 to C4 grid columns built further down.
		Dim strColumnOneHeader, strColumnTwoHeader, strColumnThreeHeader As String
		Dim strColumnFourHeader As String
		Dim strSearchFieldListResults As String
		Dim strSearchCriteria As String
		Dim strEntityName As String
		' Together these give the 1-based range of rows shown on the current grid page, as used in
		' the "Displaying x-y Of n" label.
		Dim iStartingRowNumber, iEndingRowNumber As Integer
		Dim vTotalNumRecords As Object ' total Num of records found in query
		Dim vMaxRows As Object


		'Turn on error handler if session("Tracing") wants it on
		If Session("Tracing") = "False" Then
			' The trap is armed only when Session("Tracing") is exactly "False". In every other
			' case a runtime error propagates out of the method. When armed, any error jumps
			' straight to the label at the end of the method, so labels and the grid keep whatever
			' state they had reached at that point.
			On Error GoTo ErrorTrap
		End If


		' This empty recordset is replaced by the one EAGet returns, so its own contents are never
		' read.
		Dim RSresults As New ADODB.Recordset 'instantiate a new recordset object

        '***Retrieve the search criteria saved in the session
        If Not IsNothing(Session("KnowledgeBaseAssociationSearchCriteria")) Then
            ' The saved criteria is a SQL condition fragment. Some module blocks wrap it in
            ' parentheses and AND further conditions onto it before it is passed to EAGet.
            strSearchCriteria = Session("KnowledgeBaseAssociationSearchCriteria")
        Else
            strSearchCriteria = "1=2"
            ' With no saved criteria, both labels are blanked and the grid is hidden, so counts
            ' from an earlier search are not left on screen.
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        '***Make sure an EA module has been chosen for the search

        If IsNothing(Session("KnowledgeBaseAssociationSearchEAModule")) Then
            ' A missing module name gets the same treatment as missing criteria. A failed
            ' permission check below removes this key, so later calls end here until a module is
            ' chosen again.
            strSearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False

            Exit Sub
        End If

        vMaxRows = Session("MaxRows")
        ' The module name picks at most one of the following blocks, because each block tests a
        ' different literal. If no block matches, strSearchFieldListResults stays Nothing, which
        ' VB string comparison treats as equal to "", so the method exits before any data is
        ' fetched.
        strEntityName = Session("KnowledgeBaseAssociationSearchEAModule")

		'***set up if/then statments according to the various EA modules that might call this page

		'***************************************************************************
		'***Incident Management Module
		'***************************************************************************

		If strEntityName = "Incident" Then

			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				' On a failed check, ErrorMessage receives a client-side VBScript MsgBox. Its text
				' is looked up in Application state under the language prefix plus the English
				' phrase, and its title comes from Session("MsgBoxTitle"). Before the check,
				' single quotes in the login ID are doubled, as for a SQL string literal.
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				' Removing the module key makes the next call stop at the missing-module check, so
				' the grid stays hidden rather than retrying a denied module.
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
			' Headers are Application-state entries keyed by language plus a space plus a phrase.
			' For example, if Session("Language") holds "EN", this reads Application("EN
			' IncidentID").
			strColumnOneHeader = Application(Session("Language") & " IncidentID")
			strColumnTwoHeader = Application(Session("Language") & " Summary")
			strColumnThreeHeader = Application(Session("Language") & " ContactID")
			strColumnFourHeader = Application(Session("Language") & " Status")
			' The sort order is passed to EAGet as its own argument, separate from the criteria.
			' Incident rows come back newest ID first.
			strSortOrder = "IncidentID Desc"


			' The parentheses keep any OR in the saved criteria from binding to the added clause.
			' For example, "Status='Open' OR Status='New'" becomes "(Status='Open' OR
			' Status='New') And IncidentID > 0". Only the Incident, Asset, Component, Change and
			' Task blocks add this ID > 0 condition.
			strSearchCriteria = "(" & strSearchCriteria & ") And " & strEntityName & "ID > 0"
		End If

		'***************************************************************************
		'***Problem Management Module
		'***************************************************************************

		If strEntityName = "Problem" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
				' Listing Problem records is gated on read permission for the "Incident" module,
				' not on a "Problem" permission. The KnownError block does the same.
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " ProblemID")
			strColumnTwoHeader = Application(Session("Language") & " Summary")
			strColumnThreeHeader = Application(Session("Language") & " ContactID")
			strColumnFourHeader = Application(Session("Language") & " Status")
			' Unlike the Incident block, this block leaves the saved criteria unchanged, with no
			' ID > 0 condition added.
			strSortOrder = "ProblemID Desc"

		End If


		'***************************************************************************
		'***KnownError Management Module
		'***************************************************************************

		If strEntityName = "KnownError" Then
			'***check permission
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " KnownErrorID")
			strColumnTwoHeader = Application(Session("Language") & " Summary")
			strColumnThreeHeader = Application(Session("Language") & " ContactID")
			strColumnFourHeader = Application(Session("Language") & " Status")
			strSortOrder = "KnownErrorID Desc"

		End If


		'***************************************************************************
		'***Asset Management Module
		'***************************************************************************

		If strEntityName = "Asset" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				' Asset is checked against its own module name. The Component and Software blocks
				' below check the "Asset" permission instead.
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
			strColumnOneHeader = Application(Session("Language") & " AssetID")
			strColumnTwoHeader = Application(Session("Language") & " Asset Name")
			strColumnThreeHeader = Application(Session("Language") & " Asset")
			strColumnFourHeader = Application(Session("Language") & " Owner")
			strSortOrder = "AssetID Desc"
			' The "(criteria) And AssetID > 0" form follows the same parenthesized pattern as the
			' Incident block.
			strSearchCriteria = "(" & strSearchCriteria & ") And " & strEntityName & "ID > 0"
		End If


		'***************************************************************************
		'***Asset Management Module - component
		'***************************************************************************

		If strEntityName = "Component" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " ComponentID")
			strColumnTwoHeader = Application(Session("Language") & " Component")
			strColumnThreeHeader = Application(Session("Language") & " Name")
			strColumnFourHeader = Application(Session("Language") & " Status")
			strSortOrder = "ComponentID Desc"
			strSearchCriteria = "(" & strSearchCriteria & ") And " & strEntityName & "ID > 0"
		End If


		'***************************************************************************
		'***Change Management Module
		'***************************************************************************

		If strEntityName = "Change" Then
			' Change is checked against its own module name. The Task, TaskWorkLog and
			' ChangeWorkLog blocks check the "Change" permission instead.
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " ChangeID")
			strColumnTwoHeader = Application(Session("Language") & " Summary")
			strColumnThreeHeader = Application(Session("Language") & " ContactID")
			strColumnFourHeader = Application(Session("Language") & " Status")
			strSortOrder = "ChangeID Desc"
			strSearchCriteria = "(" & strSearchCriteria & ") And " & strEntityName & "ID > 0"
		End If

		'***************************************************************************
		'***Task  Module
		'***************************************************************************

		If strEntityName = "Task" Then
			'***check permission
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " TaskID")
			strColumnTwoHeader = Application(Session("Language") & " Summary")
			strColumnThreeHeader = Application(Session("Language") & " ContactID")
			strColumnFourHeader = Application(Session("Language") & " Status")
			strSortOrder = "TaskID Desc"
			strSearchCriteria = "(" & strSearchCriteria & ") And " & strEntityName & "ID > 0"
		End If

		'***************************************************************************
		'***Contact Management Module
		'***************************************************************************

		If strEntityName = "Contact" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " ContactID")
			strColumnThreeHeader = Application(Session("Language") & " Firstname")
			strColumnFourHeader = Application(Session("Language") & " LastName")

			strSortOrder = "ContactID Asc"
		End If


		'***************************************************************************
		'***Company  Module
		'***************************************************************************

		If strEntityName = "Company" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
				' Company, Site, BusinessUnit, Organization and Department listings are all gated
				' on "Contact" read permission.
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " CompanyName")
			strColumnThreeHeader = Application(Session("Language") & " City")
			strColumnFourHeader = Application(Session("Language") & " State")
			strSortOrder = "CompanyName Asc"
		End If

		'***************************************************************************
		'***Purchase Order Module
		'***************************************************************************

		If strEntityName = "PurchaseOrder" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")

		    strColumnTwoHeader = Application(Session("Language") & " PurchaseOrder")
			strColumnThreeHeader = Application(Session("Language") & " Status")
			strColumnFourHeader = Application(Session("Language") & " Supplier")
			strSortOrder = "PurchaseOrder Desc"
		End If

        '***************************************************************************
        '***KnowledgeBase  Module
        '***************************************************************************

        If strEntityName = "KnowledgeBase" Then
            '***check permission
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ' KnowledgeBase rows are gated on "Incident" read permission. The field list uses
                ' literal KB-prefixed names rather than the module name plus "ID".
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Knowledgebase Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("KnowledgeBaseAssociationSearchEAModule")
                Exit Sub
            End If

            '***define datagrid column headers
            strSearchFieldListResults = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            strColumnOneHeader = Application(Session("Language") & " ID")
            strColumnTwoHeader = Application(Session("Language") & " Summary")
            strColumnThreeHeader = Application(Session("Language") & " Status")
            strColumnFourHeader = Application(Session("Language") & " Description")
            strSortOrder = "KBID Desc"
        End If

		'***************************************************************************
		'***Whiteboard  Module
		'***************************************************************************

		If strEntityName = "WhiteBoard" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Posting Date")
			strColumnThreeHeader = Application(Session("Language") & " Status")
			strColumnFourHeader = Application(Session("Language") & " Message")
			strSortOrder = "WhiteBoardID Desc"
		End If
		'***************************************************************************
		'***Administration SLA  Module
		'***************************************************************************

		If strEntityName = "SLA" Then
			'***define datagrid column headers
			strSearchFieldListResults = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " SLAName")
			strColumnThreeHeader = Application(Session("Language") & " Enabled")
			strColumnFourHeader = Application(Session("Language") & " SLA Module")
			strSortOrder = "SLAID Asc"
		End If

		'***************************************************************************
		'***Incident Worklog Module
		'***************************************************************************

		If strEntityName = "IncidentWorkLog" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Worklog Date")
			strColumnThreeHeader = Application(Session("Language") & " Agent")
			strColumnFourHeader = Application(Session("Language") & " Comments")
			strSortOrder = "WorkLogID Desc"
		End If
		'***************************************************************************
		'***Task Worklog Module
		'***************************************************************************

		If strEntityName = "TaskWorkLog" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Worklog Date")
			strColumnThreeHeader = Application(Session("Language") & " Agent")
			strColumnFourHeader = Application(Session("Language") & " Comments")
			strSortOrder = "TaskWorkLogID Desc"
		End If
		'***************************************************************************
		'***Change Worklog Module
		'***************************************************************************

		If strEntityName = "ChangeWorkLog" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " WorkLogDate")
			strColumnThreeHeader = Application(Session("Language") & " Agent")
			strColumnFourHeader = Application(Session("Language") & " Comments")
			strSortOrder = "ChangeWorkLogID Desc"
		End If
		'***************************************************************************
		'***Problem Worklog Module
		'***************************************************************************

		If strEntityName = "ProblemWorklog" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " WorkLogDate")
			strColumnThreeHeader = Application(Session("Language") & " Agent")
			strColumnFourHeader = Application(Session("Language") & " Comments")
			strSortOrder = "ProblemWorklogID Desc"
		End If
		'***************************************************************************
		'***Knownerror Worklog Module
		'***************************************************************************

		If strEntityName = "KnownErrorWorklog" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " WorkLogDate")
			strColumnThreeHeader = Application(Session("Language") & " Agent")
			strColumnFourHeader = Application(Session("Language") & " Comments")
			strSortOrder = "KnownErrorWorklogID Desc"
		End If
		'***************************************************************************
		'***Survey Module
		'***************************************************************************

		If strEntityName = "Survey" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " SurveyName")
			strColumnThreeHeader = Application(Session("Language") & " Status")
			strColumnFourHeader = Application(Session("Language") & " Module")
			strSortOrder = "SurveyID Asc"
		End If

		'***************************************************************************
		'***Site Management  Module
		'***************************************************************************

		If strEntityName = "Site" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Parent Company")
			strColumnFourHeader = Application(Session("Language") & " BusinessUnitName")
			strSortOrder = "SiteName Asc"
		End If

		'***************************************************************************
		'***BusinessUnit  Module
		'***************************************************************************

		If strEntityName = "BusinessUnit" Then

			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Parent Company")
			strColumnFourHeader = Application(Session("Language") & " Street Address")
			strSortOrder = "BusinessUnitName Asc"
		End If

		'***************************************************************************
		'***Organization  Module
		'***************************************************************************

		If strEntityName = "Organization" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Parent Company")
			strColumnFourHeader = Application(Session("Language") & " BusinessUnitName")
			strSortOrder = "OrganizationName Asc"
		End If

		'***************************************************************************
		'***Department  Module
		'***************************************************************************

		If strEntityName = "Department" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Contact Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Parent Company")
			strColumnFourHeader = Application(Session("Language") & " Parent Business Unit")
			strSortOrder = "DepartmentName Asc"
		End If
		'***************************************************************************
		'***Project Module
		'***************************************************************************

		If strEntityName = "Project" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEntityName) = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Project Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Type")
			strColumnFourHeader = Application(Session("Language") & " Status")
			strSortOrder = "ProjectName Asc"
		End If
		'***************************************************************************
		'***Software  Module
		'***************************************************************************

		If strEntityName = "Software" Then
			'***check permission
			If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to read Asset Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
				Session.Remove("KnowledgeBaseAssociationSearchEAModule")
				Exit Sub
			End If

			'***define datagrid column headers
			strSearchFieldListResults = strEntityName & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
			strColumnOneHeader = Application(Session("Language") & " ID")
			strColumnTwoHeader = Application(Session("Language") & " Name")
			strColumnThreeHeader = Application(Session("Language") & " Description")
			strColumnFourHeader = Application(Session("Language") & " Publisher")
			strSortOrder = "SoftwareName Asc"
		End If

		'***Falls through to here only if no known module was matched, meaning the datagrid is empty as of now
		If strSearchFieldListResults = "" Then Exit Sub

		'***Only get records from EasyAccess.biz if the module name is not blank
		If Trim(strEntityName).Length Then


            '***Make a recordset with search results

            'first, define biz object
            moHelperComObject = CreateObject("EasyAccess.biz")

            'now use biz object method to get the recordset of search results
            RSresults = moHelperComObject.EAGet(strEntityName, strSearchFieldListResults, strSearchCriteria, Session("MaxRows"), strSortOrder, Session("LoginType"), Session("LoginID"), Session.SessionID)


            ' *** save recordset statistics to an object
            vTotalNumRecords = RSresults.RecordCount

            ' *** dump ADO recordset to a DataSet for the datagrid
            Dim m_sdaResults As New OleDb.OleDbDataAdapter
            ' Before this point, EAGet received the module name, field list, criteria,
            ' Session("MaxRows"), sort order, login type, login ID and session ID, and returned
            ' the ADO recordset. Its RecordCount was kept as the total shown in the "Of n" label.
            Dim m_dsResults As DataSet
            m_dsResults = New DataSet()

            ' OleDbDataAdapter.Fill has an overload that accepts an ADO Recordset object. It
            ' copies the rows into a DataTable named "Results", which is the only table in the
            ' DataSet and is bound below as Tables(0).
            m_sdaResults.Fill(m_dsResults, RSresults, "Results")

            ' *** Populate the page's datagrid control with a data view of the full result set
            ' *** define all columns and specify the value for each
            Datagrid2.Columns.Clear()
            ' With C1 as the key field, each displayed row's first-column value can be read from
            ' Datagrid2.DataKeys by item index.
            Datagrid2.DataKeyField = "C1"

            ' The first column is a ButtonColumn, not a plain BoundColumn, so that clicking the C1
            ' value posts back and raises the grid's ItemCommand with CommandName "C1_Click". The
            ' blue text makes it read as a link.
            Dim objHyperLinkColumn As New ButtonColumn
            objHyperLinkColumn.HeaderText = strColumnOneHeader
            objHyperLinkColumn.DataTextField = "C1"
            objHyperLinkColumn.CommandName = "C1_Click"
            objHyperLinkColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(objHyperLinkColumn)

            ' Columns two to four are plain bound text columns. The grid's columns are cleared
            ' above and re-added on every call, so repeated binds do not stack extra copies.
            Dim objTextColumn2 As New BoundColumn
            objTextColumn2.HeaderText = strColumnTwoHeader
            objTextColumn2.DataField = "C2"
            Datagrid2.Columns.Add(objTextColumn2)

            Dim objTextColumn3 As New BoundColumn
            objTextColumn3.HeaderText = strColumnThreeHeader
            objTextColumn3.DataField = "C3"
            Datagrid2.Columns.Add(objTextColumn3)

            Dim objTextColumn4 As New BoundColumn
            objTextColumn4.HeaderText = strColumnFourHeader
            objTextColumn4.DataField = "C4"
            Datagrid2.Columns.Add(objTextColumn4)

            'specify the datasource for datagrid
            Datagrid2.DataSource = m_dsResults.Tables(0)
            ' The stored page index is applied before DataBind so that the bind renders that page.
            ' A DataGrid requires the index to be below its PageCount when binding, and otherwise
            ' DataBind raises an exception, which with the trap armed ends the method.
            If Not IsNothing(Session("KnowledgebaseAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session("KnowledgebaseAssociationsDatagrid2PageIndex")
            End If
            ' After binding, Items holds only the rows of the current page, not the whole result
            ' set.
            Datagrid2.DataBind()

            ' A count of zero on the current page hides the grid and the page label.
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                Datagrid2.Visible = False

                'if no search results, do this
			    If Left(Session("KnowledgeBaseAssociationSearchCriteria"), 3) = "1=2" Then
				    NumFoundLabel2.Text = ""
			    Else
				    NumFoundLabel2.Text = Application(Session("Language") & " No Search Results")
				    NumFoundLabel2.ForeColor = System.Drawing.Color.White
			    End If
            Else
                'Else statement if search results populate, do this
                'Set the text of the Page Count appropriately
			PageLabel2.Text = Application(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
			    ' PageLabel2's colour is set here, since PageLabel2 carries the text. Both labels
			    ' exist on the page.
			    PageLabel2.ForeColor = System.Drawing.Color.White
                Datagrid2.Visible = True

                '***Compute and render the range of records currenty being viewed
                '***First, compute the starting row number of viewed records
                iStartingRowNumber = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19

                '***Second, compute the ending row number of viewed records
                iEndingRowNumber = iStartingRowNumber + Datagrid2.Items.Count - 1

			' The range assumes 20 rows per page and does not read Datagrid2.PageSize. On page
			' index 2, the start is (3*20)-19 = 41. With 7 rows on that page, the end is 41+7-1 =
			' 47, giving "Displaying 41-47 Of" followed by vTotalNumRecords.
			NumFoundLabel2.Text = Application(Session("Language") & " Displaying") & " " & iStartingRowNumber & "-" & iEndingRowNumber & " " & Application(Session("Language") & " Of") & " " & vTotalNumRecords
			NumFoundLabel2.ForeColor = System.Drawing.Color.White
            End If


			'***close the data adapter object
			m_sdaResults.Dispose()

			'***Make sure to toss the biz object
			moHelperComObject = Nothing

		End If

		'***If user is revisiting xpage and set a page for this grid, set the grid to that page
		If Not IsNothing(Session("KnowledgebaseAssociationsDatagrid2PageIndex")) Then
			' This runs after DataBind and repeats the assignment made before binding. It also
			' runs when no module block matched and nothing was bound.
			Datagrid2.CurrentPageIndex = Session("KnowledgebaseAssociationsDatagrid2PageIndex")
		End If


		'***If user positioned himself on a record, reflect that position as a selected/highlighted row
		If Not IsNothing(Session("KnowledgeBaseHighlightedModuleAssociationID")) AndAlso CInt(Session("KnowledgeBaseHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
			' The stored value is used as a zero-based item index within the current page, and it
			' is applied only when it is below the number of rows displayed. Its row is then
			' recoloured gray on white.
			Datagrid2.SelectedIndex = Session("KnowledgeBaseHighlightedModuleAssociationID")
			Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
			Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
		End If

' Every trapped error lands here and the method ends with no recovery, leaving the grid and labels
' in whatever state they had reached.
ErrorTrap:
	End Sub

End Class
