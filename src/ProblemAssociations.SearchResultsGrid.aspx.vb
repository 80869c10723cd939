Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports ADODB
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Drawing.Color
Imports System.Web.Mail
Imports Crystal = CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Datagrid2 with rows of the module named in Session("ProblemAssociationSearchEAModule")
    ''' that match the condition stored by Search_Click. Each module branch checks read permission
    ''' and picks four columns aliased C1 to C4, localized headers, and a sort order. The grid
    ''' columns are then rebuilt around those aliases, so one layout serves every module. The method
    ''' also sets the paging and count labels and reapplies a stored row highlight.
    ''' </summary>
    Sub BindData2()
        ' With Session("Tracing") = "False", any error jumps to L0 at the end, leaving the grid as
        ' far as binding got, with no message.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' This recordset is replaced by the one EAGet returns further down.
        Dim oRS As ADODB.Recordset = New ADODB.RecordsetClass

        Dim oEA As Object
        Dim strEAModule As String
        Dim strEventName1 As String
        Dim strEventName2 As String
        Dim strEventName3 As String
        Dim strEventName4 As String
        Dim strCols As String

        Dim intMaxRows As Object
        Dim intTotalNumRows As Object
        Dim strSearchCriteria As String
        Dim intStart As Integer
        Dim intFinish As Integer
        Dim strSortByCriteria As Object

        ' No stored condition means no search has run in this session, so the grid and its labels
        ' are hidden instead of querying.
        If Not (IsNothing(Session.Item("ProblemAssociationSearchCriteria"))) Then
            strSearchCriteria = Session.Item("ProblemAssociationSearchCriteria")
        Else
            strSearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        ' Every failed permission check below also removes this key. After a refusal, later calls
        ' stop here for as long as the key stays absent.
        If (IsNothing(Session.Item("ProblemAssociationSearchEAModule"))) Then
            'Cookie has expired or session never started. Clean up.
            strSearchCriteria = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If

        intMaxRows = Session.Item("MaxRows")
        strEAModule = Session.Item("ProblemAssociationSearchEAModule")

        ' Each module branch follows the same pattern: a permission check, then the column list,
        ' the four header captions and the sort order. The tests are independent Ifs rather than
        ' ElseIf, each comparing against the same module name.
        If strEAModule = "Incident" Then

            'Check if the user has permission to read the Incident
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read") & " " & strEAModule & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' C1 to C4 are the only names the grid columns bind to, so every module's column list
            ' must produce exactly these four aliases.
            strCols = strEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            ' Captions come from Application with the language prefixed: for language "English",
            ' the key is "English IncidentID".
            strEventName1 = Application.Item(Session.Item("Language") & " IncidentID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "IncidentID Desc"
            ' Wraps the stored condition and adds an ID filter, so "Status='Open' Or Priority=1"
            ' becomes "(Status='Open' Or Priority=1) And IncidentID > 0". The parentheses keep the
            ' user's Or from bypassing the added test.
            strSearchCriteria = "(" & strSearchCriteria & ")" & " And " & "IncidentID > 0"
        End If

        If strEAModule = "Problem" Then

            'Check if the user has permission to read the Problem
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read a Problem.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Problem rows use the same four columns as Incident, but the stored condition is
            ' passed on unchanged, without an added ID filter.
            strCols = strEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ProblemID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "ProblemID Desc"
        End If

        If strEAModule = "KnownError" Then

            'Check if the user has permission to read the Problem
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to view the Incident Management module.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Known errors show ID, summary, contact and status, with the highest IDs on the first
            ' page.
            strCols = strEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " KnownErrorID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "KnownErrorID Desc"
        End If

        If strEAModule = "Asset" Then

            'Check if the user has permission to read the Asset
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Asset Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Asset columns are the asset name, asset and owner rather than summary and status.
            ' The condition gains "AssetID > 0".
            strCols = strEAModule & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " AssetID")
            strEventName2 = Application.Item(Session.Item("Language") & " Asset Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Asset")
            strEventName4 = Application.Item(Session.Item("Language") & " Owner")
            strSortByCriteria = "AssetID Desc"
            strSearchCriteria = "(" & strSearchCriteria & ")" & " And " & "AssetID > 0"
        End If

        If strEAModule = "Component" Then

            'Check if the user has permission to read the Asset
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Asset Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Component needs read permission on Asset. C2 and C3 hold the component and its name,
            ' and the condition gains "ComponentID > 0".
            strCols = strEAModule & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ComponentID")
            strEventName2 = Application.Item(Session.Item("Language") & " Component")
            strEventName3 = Application.Item(Session.Item("Language") & " Name")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "ComponentID Desc"
            strSearchCriteria = "(" & strSearchCriteria & ")" & " And " & "ComponentID > 0"
        End If

        If strEAModule = "Change" Then

            'Check if the user has permission to read the Change
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Change Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Change rows use the summary layout, and the condition gains "ChangeID > 0".
            strCols = strEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ChangeID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "ChangeID Desc"
            strSearchCriteria = "(" & strSearchCriteria & ")" & " And " & "ChangeID > 0"
        End If

        If strEAModule = "Task" Then

            'Check if the user has permission to read the task
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Change Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Task permission is checked against Change. The condition gains "TaskID > 0", wrapped
            ' the same way as Incident.
            strCols = strEAModule & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " TaskID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "TaskID Desc"
            strSearchCriteria = "(" & strSearchCriteria & ")" & " And " & "TaskID > 0"
        End If

        If strEAModule = "Contact" Then

            'Check if the user has permission to read the Contact
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Contact keys on the Contact_ID column, so C1 and DataKeys hold that value. The
            ' visible ContactID sits in C2 and drives the ascending sort.
            strCols = strEAModule & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName3 = Application.Item(Session.Item("Language") & " Firstname")
            strEventName4 = Application.Item(Session.Item("Language") & " LastName")
            strSortByCriteria = "ContactID Asc"
        End If

        If strEAModule = "Company" Then

            'Check if the user has permission to read the Company
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Company needs read permission on Contact, as Site, BusinessUnit, Organization and
            ' Department do below. All of these list alphabetically by name.
            strCols = strEAModule & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " CompanyName")
            strEventName3 = Application.Item(Session.Item("Language") & " City")
            strEventName4 = Application.Item(Session.Item("Language") & " State")
            strSortByCriteria = "CompanyName Asc"
        End If

        If strEAModule = "PurchaseOrder" Then

            'Check if the user has permission to read
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ' This refusal text is built without an Application lookup, so it appears in
                ' English whatever the session language.
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & chr(34) & " You do not have permission to read" & " " & strEAModule & " Information." & " " & chr(34) & ", vbInformation, " & chr(34) & Session.Item("MsgBoxTitle") & chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Purchase orders are sorted by the PurchaseOrder column in descending order rather
            ' than by their ID.
            strCols = strEAModule & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " PurchaseOrder")
            strEventName3 = Application.Item(Session.Item("Language") & " Status")
            strEventName4 = Application.Item(Session.Item("Language") & " Supplier")
            strSortByCriteria = "PurchaseOrder Desc"
        End If

        If strEAModule = "KnowledgeBase" Then

            'Check if the user has permission to read
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Knowledgebase Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Knowledge-base columns carry a KB prefix, so the list is written out instead of
            ' being built from the module name plus "ID".
            strCols = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Summary")
            strEventName3 = Application.Item(Session.Item("Language") & " Status")
            strEventName4 = Application.Item(Session.Item("Language") & " Description")
            strSortByCriteria = "KBID Desc"
        End If

        If strEAModule = "WhiteBoard" Then

            'Check if the user has permission to read
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Whiteboard Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Whiteboard rows show the posting date in C2 and the message text in C4.
            strCols = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Posting Date")
            strEventName3 = Application.Item(Session.Item("Language") & " Status")
            strEventName4 = Application.Item(Session.Item("Language") & " Message")
            strSortByCriteria = "WhiteBoardID Desc"
        End If

        If strEAModule = "SLA" Then
            'No permissions are checked, as this should be available to everyone.
            'do not filter any of the search criteria results for in the query.
            strCols = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " SLAName")
            strEventName3 = Application.Item(Session.Item("Language") & " Enabled")
            strEventName4 = Application.Item(Session.Item("Language") & " SLA Module")
            strSortByCriteria = "SLAID Asc"
        End If

        If strEAModule = "Change" Then

            'Check if the user has permission to view the module
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Change Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("AssetAssociationSearchEAModule")
                Exit Sub
            End If

            strCols = strEAModule & "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ChangeID")
            strEventName2 = Application.Item(Session.Item("Language") & " Status")
            strEventName3 = Application.Item(Session.Item("Language") & " ContactID")
            strEventName4 = Application.Item(Session.Item("Language") & " Summary")
            strSortByCriteria = "ChangeID Desc"
        End If

        If strEAModule = "IncidentWorkLog" Then

            'Check if the user has permission to read the Incident
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Incident Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Every work-log module shares the ID, date, agent and comments layout. Only the key
            ' column, the required permission and the sort key differ.
            strCols = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Worklog Date")
            strEventName3 = Application.Item(Session.Item("Language") & " Agent")
            strEventName4 = Application.Item(Session.Item("Language") & " Comments")
            strSortByCriteria = "WorkLogID Desc"
        End If

        If strEAModule = "TaskWorkLog" Then

            'Check if the user has permission to read the task
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Change Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Task work logs require read permission on Change and list the highest TaskWorkLogID
            ' first.
            strCols = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Worklog Date")
            strEventName3 = Application.Item(Session.Item("Language") & " Agent")
            strEventName4 = Application.Item(Session.Item("Language") & " Comments")
            strSortByCriteria = "TaskWorkLogID Desc"
        End If

        If strEAModule = "ChangeWorkLog" Then

            'Check if the user has permission to view the module
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Change Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Change work logs also require read permission on Change.
            strCols = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " WorkLogDate")
            strEventName3 = Application.Item(Session.Item("Language") & " Agent")
            strEventName4 = Application.Item(Session.Item("Language") & " Comments")
            strSortByCriteria = "ChangeWorkLogID Desc"
        End If

        If strEAModule = "ProblemWorklog" Then

            'Check if the user has permission to read the Incident
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Incident Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Problem work logs require read permission on Incident and sort by ProblemWorklogID
            ' descending.
            strCols = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " WorkLogDate")
            strEventName3 = Application.Item(Session.Item("Language") & " Agent")
            strEventName4 = Application.Item(Session.Item("Language") & " Comments")
            strSortByCriteria = "ProblemWorklogID Desc"
        End If

        If strEAModule = "KnownErrorWorklog" Then

            'Check if the user has permission to read the Incident
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Incident Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Known-error work logs check permission against the module's own name, unlike the
            ' other work-log branches.
            strCols = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " WorkLogDate")
            strEventName3 = Application.Item(Session.Item("Language") & " Agent")
            strEventName4 = Application.Item(Session.Item("Language") & " Comments")
            strSortByCriteria = "KnownErrorWorklogID Desc"
        End If

        If strEAModule = "Survey" Then

            'Check if the user has permission to view the module
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", strEAModule)) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Incident Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Surveys list in ascending ID order, and C4 shows the module each survey belongs to.
            strCols = strEAModule & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " SurveyName")
            strEventName3 = Application.Item(Session.Item("Language") & " Status")
            strEventName4 = Application.Item(Session.Item("Language") & " Module")
            strSortByCriteria = "SurveyID Asc"
        End If

        If strEAModule = "Site" Then

            'Check if the user has permission to read the Site
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Site rows show the parent company and business unit names in C3 and C4, sorted by
            ' site name.
            strCols = strEAModule & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Parent Company")
            strEventName4 = Application.Item(Session.Item("Language") & " BusinessUnitName")
            strSortByCriteria = "SiteName Asc"
        End If

        If strEAModule = "BusinessUnit" Then

            'Check if the user has permission to read the BusinessUnit
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Business units show their parent company in C3 and the street address in C4.
            strCols = strEAModule & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Parent Company")
            strEventName4 = Application.Item(Session.Item("Language") & " Street Address")
            strSortByCriteria = "BusinessUnitName Asc"
        End If

        If strEAModule = "Organization" Then

            'Check if the user has permission to read the Organization
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Organizations share the site layout: name, parent company, then business unit.
            strCols = strEAModule & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Parent Company")
            strEventName4 = Application.Item(Session.Item("Language") & " BusinessUnitName")
            strSortByCriteria = "OrganizationName Asc"
        End If

        If strEAModule = "Department" Then

            'Check if the user has permission to read the Department
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Contact Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Departments show the parent company and the parent business unit beside the
            ' department name.
            strCols = strEAModule & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Parent Company")
            strEventName4 = Application.Item(Session.Item("Language") & " Parent Business Unit")
            strSortByCriteria = "DepartmentName Asc"
        End If

        If strEAModule = "Project" Then

            'Check if the user has permission to read the Project
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project")) Then
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session.Item("Language") & " You do not have permission to read Project Information.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If

            ' Project permission is checked on Project itself. Rows list by project name with type
            ' and status.
            strCols = strEAModule & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Type")
            strEventName4 = Application.Item(Session.Item("Language") & " Status")
            strSortByCriteria = "ProjectName Asc"
        End If

        If strEAModule = "Software" Then

            'Check if the user has permission to read the Software
            If Not (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")) Then
                ' As with PurchaseOrder, this refusal text is not localized through Application.
                ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & "You do not have permission to read" & " " & strEAModule & " Information." & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
                Session.Remove("ProblemAssociationSearchEAModule")
                Exit Sub
            End If
            strCols = strEAModule & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            strEventName1 = Application.Item(Session.Item("Language") & " ID")
            strEventName2 = Application.Item(Session.Item("Language") & " Name")
            strEventName3 = Application.Item(Session.Item("Language") & " Description")
            strEventName4 = Application.Item(Session.Item("Language") & " Publisher")
            strSortByCriteria = "SoftwareName Asc"
        End If

        ' A module name matching no branch leaves strCols empty, so nothing is queried and the
        ' grid is left as it was.
        If strCols = "" Then
            'Security is key. no column name is passed here on purpose (meaning the user does not have permission) so exit the sub.
            Exit Sub
        End If

        ' The length is converted to Boolean, so any module name that is not blank after trimming
        ' enters this block.
        If Trim(strEAModule).Length Then
            oEA = CreateObject("EasyAccess.biz")
            ' EAGet receives the table name, the aliased column list, the combined condition,
            ' Session("MaxRows"), the sort order and the login details.
            oRS = oEA.EAGet(strEAModule, strCols, strSearchCriteria, Session("MaxRows"), strSortByCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The total is read from the recordset before it is copied. It is the figure shown
            ' after "Of" in the count label, not the number of rows on the page.
            intTotalNumRows = oRS.RecordCount

            Dim oDataAdapter As New OleDbDataAdapter()
            Dim oDataSet As New DataSet()
            ' This OleDbDataAdapter.Fill overload copies the ADO recordset into a new DataTable
            ' named "Results". That is the only table in the DataSet, so it becomes Tables(0)
            ' below.
            oDataAdapter.Fill(oDataSet, oRS, "Results")

            ' Columns are cleared and rebuilt on every bind because the header captions change
            ' with the module. DataKeyField C1 makes DataKeys hold each row's ID.
            Datagrid2.Columns.Clear()
            Datagrid2.DataKeyField = "C1"

            ' The first column renders the ID as a button whose command name "C1_Click" reaches
            ' the grid's item-command event.
            Dim ButtonColumn1 As New ButtonColumn
            ButtonColumn1.HeaderText = strEventName1
            ButtonColumn1.DataTextField = "C1"
            ButtonColumn1.CommandName = "C1_Click"
            ' Blue, and Black, Gray and White further down, come from the imported
            ' System.Drawing.Color.
            ButtonColumn1.ItemStyle.ForeColor = Blue
            Datagrid2.Columns.Add(ButtonColumn1)

            Dim boundColumn2 As New BoundColumn
            boundColumn2.HeaderText = strEventName2
            boundColumn2.DataField = "C2"
            Datagrid2.Columns.Add(boundColumn2)

            Dim boundColumn3 As New BoundColumn
            boundColumn3.HeaderText = strEventName3
            boundColumn3.DataField = "C3"
            Datagrid2.Columns.Add(boundColumn3)

            Dim boundColumn4 As New BoundColumn
            boundColumn4.HeaderText = strEventName4
            boundColumn4.DataField = "C4"
            Datagrid2.Columns.Add(boundColumn4)

            ' The stored page index must be set before DataBind, because the grid selects the
            ' page's rows while binding.
            If Not IsNothing(Session.Item("ProblemAssociationsDatagrid2PageIndex")) Then
                Datagrid2.CurrentPageIndex = Session.Item("ProblemAssociationsDatagrid2PageIndex")
            End If

            Datagrid2.DataSource = oDataSet.Tables(0)
            Datagrid2.DataBind()

            ' With no rows on the page, the grid and page label are hidden. The count label is
            ' emptied only when the stored condition starts with the "1=2" failure marker;
            ' otherwise it keeps its previous text.
            If Datagrid2.Items.Count = 0 Then
                'There were no records fetched from the database.
                PageLabel2.Visible = False
                Datagrid2.Visible = False
                If Left(Session.Item("ProblemAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                End If
            Else
                'Records were fetched.
                PageLabel2.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (Datagrid2.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                Datagrid2.Visible = True

                ' The row range assumes 20 rows per page. Page index 2 gives a start of 3*20-19 =
                ' 41; with 7 rows on that page, the finish is 41+6 = 47, shown as "41-47 Of" the
                ' total.
                intStart = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19
                intFinish = intStart + (Datagrid2.Items.Count - 1)
                NumFoundLabel2.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & intStart & "-" & intFinish & " " & Application.Item(Session.Item("Language") & " Of") & " " & intTotalNumRows
                NumFoundLabel2.ForeColor = Black

            End If
            oDataAdapter.Dispose()
            oEA = Nothing
        End If

        'Determine whether the datagrid row would be highlighted(if previously clicked)
        If Not IsNothing(Session.Item("ProblemHighlightedModuleAssociationID")) Then
            Datagrid2.SelectedIndex = Session.Item("ProblemHighlightedModuleAssociationID")
            If Not IsNothing(Datagrid2.SelectedItem) Then
                Datagrid2.SelectedItem.BackColor = Gray
                Datagrid2.SelectedItem.ForeColor = White
            End If
        End If
' L0 is both the normal end and the error target, so a failure anywhere above ends the bind
' without a message.
L0:
    End Sub

End Class
