Imports System
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Web.UI.HtmlControls

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing

Partial Class ComponentAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills Datagrid2 with the records matching the stored search. It reads the criteria and
    ''' module name from session, checks read permission for that module, and picks four result
    ''' fields aliased C1 to C4 with localized headers and a sort order. It then fetches an ADO
    ''' recordset through the EasyAccess.biz EAGet call, copies it into a DataSet and rebuilds the
    ''' grid columns before binding. Labels report the page and row range. The stored page index and
    ''' highlighted row are reapplied at the end.
    ''' </summary>
    Sub BindData2()


        ' Errors are trapped to the end of the method only when Session Tracing is "False".
        ' Otherwise they surface normally.
        If Session("Tracing") = "False" Then

            On Error GoTo Skip
        End If

        Dim ModuleIDFieldName As String
        Dim ModuleRecordID As String
        Dim Criteria As String

        ' The New recordset is replaced by the one EAGet returns. It is closed at the end only if
        ' it is still open.
        Dim thisRecordset As ADODB.Recordset = New ADODB.Recordset
        ' obj and the other untyped locals are Object, so calls made through them are late-bound
        ' and resolved at run time.
        Dim obj
        Dim MaxRows
        Dim strResultsFields As String
        Dim thisCol As ButtonColumn
        Dim thisCol3 As BoundColumn
        Dim thisCol4 As BoundColumn
        Dim thisCol2 As BoundColumn

        Dim iCount
        Dim strColumnName1
        Dim strColumnName2
        Dim strColumnName3
        Dim strColumnName4
        Dim SortString



        ' Without stored criteria there is no search to show. The grid is hidden, both labels are
        ' blanked and nothing is queried.
        If Not IsNothing(Session("ComponentAssociationSearchCriteria")) Then
            Criteria = Session("ComponentAssociationSearchCriteria")


        Else
            Criteria = "1=2"

            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub

        End If

        ' The same happens when no module has been stored. A failed permission check below removes
        ' this key, so later calls also stop here until a module is stored again.
        If IsNothing(Session("ComponentAssociationSearchEAModule")) Then

            Criteria = "1=2"

            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        Else

        End If


        MaxRows = Session("MaxRows")

        ' The stored module name selects the block below whose literal it equals. The blocks are
        ' separate If statements, but their literals are all distinct, so at most one runs.
        ModuleIDFieldName = Session("ComponentAssociationSearchEAModule")


        If ModuleIDFieldName = "Incident" Then

            ' LoginID has its single quotes doubled before the Read check. On refusal a localized
            ' MsgBox is shown, the module key is removed so the grid is not rebuilt for that
            ' module, and the method ends. Each permission block below follows this pattern.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Fields are aliased C1 to C4 so that the column setup further down binds the same
            ' names for every module. C1 is always the record ID, which becomes the grid's data
            ' key.
            strResultsFields = ModuleIDFieldName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

            ' Header text comes from Application state keyed by the session language, a space and
            ' the English label. A language with no matching entry gives an empty header.
            strColumnName1 = Application.Item(Session("Language") & " IncidentID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " ContactID")
            strColumnName4 = Application.Item(Session("Language") & " Status")

            SortString = "IncidentID Desc"
            ' The criteria are wrapped and an ID filter is added: "Status='Open'" becomes
            ' "(Status='Open') And IncidentID > 0". Asset, Component, Change and Task get the same
            ' filter on their own ID. Every other module passes the criteria unchanged.
            Criteria = "(" & Criteria & ") And IncidentID > 0"


        End If

        If ModuleIDFieldName = "Problem" Then
            ' Problem records are gated by Incident read permission rather than a permission of
            ' their own.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Problem shows the same summary, contact and status layout as Incident, newest
            ' ProblemID first, but adds no ID filter.
            strResultsFields = ModuleIDFieldName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " ProblemID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " ContactID")
            strColumnName4 = Application.Item(Session("Language") & " Status")

            SortString = "ProblemID Desc"


        End If

        If ModuleIDFieldName = "KnownError" Then
            ' KnownError is likewise gated by Incident read permission and keeps the criteria
            ' unwrapped.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " KnownErrorID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " ContactID")
            strColumnName4 = Application.Item(Session("Language") & " Status")

            SortString = "KnownErrorID Desc"

        End If

        If ModuleIDFieldName = "Asset" Then
            ' Asset uses its own permission and shows AssetName, Asset and Owner instead of the
            ' summary and contact fields.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"

            strColumnName1 = Application.Item(Session("Language") & " AssetID")
            strColumnName2 = Application.Item(Session("Language") & " Asset Name")
            strColumnName3 = Application.Item(Session("Language") & " Asset")
            strColumnName4 = Application.Item(Session("Language") & " Owner")

            SortString = "AssetID Desc"
            Criteria = "(" & Criteria & ") And AssetID > 0"

        End If

        If ModuleIDFieldName = "Component" Then
            ' Component search requires Asset read permission.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Component results show the component, its name and its status, newest ID first.
            strResultsFields = ModuleIDFieldName & "ID as C1, Component as C2, ComponentName as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " ComponentID")
            strColumnName2 = Application.Item(Session("Language") & " Component")
            strColumnName3 = Application.Item(Session("Language") & " Name")
            strColumnName4 = Application.Item(Session("Language") & " Status")


            SortString = "ComponentID Desc"
            Criteria = "(" & Criteria & ") And ComponentID > 0"

        End If

        If ModuleIDFieldName = "Change" Then


            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Change is checked under its own name and uses the shared summary, contact and status
            ' layout.
            strResultsFields = ModuleIDFieldName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " ChangeID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " ContactID")
            strColumnName4 = Application.Item(Session("Language") & " Status")


            SortString = "ChangeID Desc"
            Criteria = "(" & Criteria & ") And ChangeID > 0"

        End If

        If ModuleIDFieldName = "Task" Then

            ' Task records require Change read permission. Their ID filter is added in the same
            ' way as Change's.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " TaskID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " ContactID")
            strColumnName4 = Application.Item(Session("Language") & " Status")

            SortString = "TaskID Desc"
            Criteria = "(" & Criteria & ") And TaskID > 0"
        End If


        If ModuleIDFieldName = "Contact" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Contact's key column is Contact_ID, with an underscore. ContactID is shown as the
            ' second column and drives the ascending sort.
            strResultsFields = ModuleIDFieldName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " ContactID")
            strColumnName3 = Application.Item(Session("Language") & " Firstname")
            strColumnName4 = Application.Item(Session("Language") & " LastName")

            SortString = "ContactID Asc"
        End If

        If ModuleIDFieldName = "Company" Then
            ' Company, and Site, BusinessUnit, Organization and Department below, are all gated by
            ' Contact read permission and sorted ascending by name.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Company rows are keyed by CompanyID and show city and state or province as the last
            ' two columns.
            strResultsFields = ModuleIDFieldName & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " CompanyName")
            strColumnName3 = Application.Item(Session("Language") & " City")
            strColumnName4 = Application.Item(Session("Language") & " State/Prov")

            SortString = "CompanyName Asc"
        End If


        If ModuleIDFieldName = "PurchaseOrder" Then
            ' PurchaseOrder has its own permission and sorts descending on the PurchaseOrder field
            ' rather than on its ID.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read the Purchase Order Information.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " PurchaseOrder")
            strColumnName3 = Application.Item(Session("Language") & " Status")
            strColumnName4 = Application.Item(Session("Language") & " Supplier")

            SortString = "PurchaseOrder Desc"
        End If


        If ModuleIDFieldName = "KnowledgeBase" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' KnowledgeBase fields use a KB prefix, so they are written out in full instead of
            ' being built from the module name.
            strResultsFields = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Summary")
            strColumnName3 = Application.Item(Session("Language") & " Status")
            strColumnName4 = Application.Item(Session("Language") & " Description")

            SortString = "KBID Desc"
        End If

        If ModuleIDFieldName = "WhiteBoard" Then
            ' WhiteBoard checks its own permission and lists postings newest ID first.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Posting Date")
            strColumnName3 = Application.Item(Session("Language") & " Status")
            strColumnName4 = Application.Item(Session("Language") & " Message")

            SortString = "WhiteBoardID Desc"

        End If

        If ModuleIDFieldName = "SLA" Then
            '
            'no permissions checks, available to everyone
            '
            strResultsFields = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " SLAName")
            strColumnName3 = Application.Item(Session("Language") & " Enabled")
            strColumnName4 = Application.Item(Session("Language") & " SLA Module")

            SortString = "SLAID Asc"

        End If


        If ModuleIDFieldName = "IncidentWorkLog" Then


            ' The worklog modules use their parent's permission: IncidentWorkLog uses Incident,
            ' TaskWorkLog and ChangeWorkLog use Change, and ProblemWorklog uses Problem.
            ' KnownErrorWorklog is checked under its own name.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Each worklog type has its own ID column as C1. Worklog date, agent and comments fill
            ' the other three, newest ID first.
            strResultsFields = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Worklog Date")
            strColumnName3 = Application.Item(Session("Language") & " Agent")
            strColumnName4 = Application.Item(Session("Language") & " Comments")

            SortString = "WorkLogID Desc"
        End If

        If ModuleIDFieldName = "TaskWorkLog" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Worklog Date")
            strColumnName3 = Application.Item(Session("Language") & " Agent")
            strColumnName4 = Application.Item(Session("Language") & " Comments")

            SortString = "TaskWorkLogID Desc"

        End If

        If ModuleIDFieldName = "ChangeWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " WorkLogDate")
            strColumnName3 = Application.Item(Session("Language") & " Agent")
            strColumnName4 = Application.Item(Session("Language") & " Comments")

            SortString = "ChangeWorkLogID Desc"

        End If

        If ModuleIDFieldName = "ProblemWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Problem") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " WorkLogDate")
            strColumnName3 = Application.Item(Session("Language") & " Agent")
            strColumnName4 = Application.Item(Session("Language") & " Comments")

            SortString = "ProblemWorklogID Desc"
        End If


        If ModuleIDFieldName = "KnownErrorWorklog" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " WorkLogDate")
            strColumnName3 = Application.Item(Session("Language") & " Agent")
            strColumnName4 = Application.Item(Session("Language") & " Comments")

            SortString = "KnownErrorWorklogID Desc"

        End If

        If ModuleIDFieldName = "Survey" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Survey Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            ' Survey is checked under its own name and shows the survey's status and module,
            ' sorted ascending by ID.
            strResultsFields = ModuleIDFieldName & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " SurveyName")
            strColumnName3 = Application.Item(Session("Language") & " Status")
            strColumnName4 = Application.Item(Session("Language") & " Module")

            SortString = "SurveyID Asc"

        End If

        If ModuleIDFieldName = "Site" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If


            ' Site, BusinessUnit, Organization and Department each show their parent company as
            ' C3. C4 is the business unit for Site, Organization and Department, and the street
            ' address for BusinessUnit.
            strResultsFields = ModuleIDFieldName & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Parent Company")
            strColumnName4 = Application.Item(Session("Language") & " BusinessUnitName")
            SortString = "SiteName Asc"
        End If

        If ModuleIDFieldName = "BusinessUnit" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Parent Company")
            strColumnName4 = Application.Item(Session("Language") & " Street Address")

            SortString = "BusinessUnitName Asc"
        End If

        If ModuleIDFieldName = "Organization" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Parent Company")
            strColumnName4 = Application.Item(Session("Language") & " BusinessUnitName")

            SortString = "OrganizationName Asc"
        End If

        If ModuleIDFieldName = "Department" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Parent Company")
            strColumnName4 = Application.Item(Session("Language") & " Parent Business Unt")
            SortString = "DepartmentName Asc"
        End If

        If ModuleIDFieldName = "Project" Then
            ' Project has its own permission and sorts ascending by project name.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", ModuleIDFieldName) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Type")
            strColumnName4 = Application.Item(Session("Language") & " Status")

            SortString = "ProjectName Asc"
        End If

        If ModuleIDFieldName = "Software" Then
            ' Software is gated by Asset read permission and shows its description and publisher.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ComponentAssociationSearchEAModule")
                Exit Sub
            End If

            strResultsFields = ModuleIDFieldName & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"

            strColumnName1 = Application.Item(Session("Language") & " ID")
            strColumnName2 = Application.Item(Session("Language") & " Name")
            strColumnName3 = Application.Item(Session("Language") & " Description")
            strColumnName4 = Application.Item(Session("Language") & " Publisher")

            SortString = "SoftwareName Asc"
        End If


        ' When no block matched the module name, strResultsFields is still Nothing, which equals
        ' "" in this comparison. The method then ends without querying and leaves the grid as it
        ' was.
        If strResultsFields = "" Then
            Exit Sub
        End If

        ' A matched block always leaves a non-empty module name here. The query and the grid
        ' rebuild happen only inside this block.
        If Trim(ModuleIDFieldName).Length <> 0 Then


            ' The business object is created late-bound on each call and released after the grid
            ' is filled.
            obj = CreateObject("EasyAccess.biz", "")

            ' EAGet receives the module, the aliased field list, the combined criteria, the
            ' session MaxRows limit, the sort order, and the caller's login type, login ID and
            ' session ID.
            thisRecordset = obj.EAGet(ModuleIDFieldName, strResultsFields, Criteria, Session("MaxRows"), SortString, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' RecordCount is taken from the recordset before it is copied. It is the total shown
            ' after "Of" in the row-count label.
            iCount = thisRecordset.RecordCount
            Dim oAdapter As OleDb.OleDbDataAdapter
            Dim oDataSet As DataSet
            oAdapter = New OleDb.OleDbDataAdapter

            oDataSet = New DataSet
            ' This Fill overload reads the ADO recordset into a DataTable named Results, which
            ' becomes Tables(0) of the new DataSet.
            oAdapter.Fill(oDataSet, thisRecordset, "Results")

            ' Columns are added in code on every call, so they are cleared first. Otherwise each
            ' bind would append another four.
            Datagrid2.Columns.Clear()

            ' DataKeyField exposes each row's C1 value, the record ID, through Datagrid2.DataKeys.
            Datagrid2.DataKeyField = "C1"

            thisCol = New ButtonColumn
            thisCol.HeaderText = strColumnName1
            thisCol.DataTextField = "C1"
            ' Clicking an ID raises the grid's ItemCommand with CommandName C1_Click. The ID is
            ' drawn in blue so it stands out as clickable.
            thisCol.CommandName = "C1_Click"
            thisCol.ItemStyle.ForeColor = Color.Blue

            Datagrid2.Columns.Add(thisCol)

            ' C2 to C4 are plain bound columns whose headers are the localized names set by the
            ' matching module block.
            thisCol2 = New BoundColumn
            thisCol2.HeaderText = strColumnName2
            thisCol2.DataField = "C2"
            Datagrid2.Columns.Add(thisCol2)


            thisCol3 = New BoundColumn
            thisCol3.HeaderText = strColumnName3
            thisCol3.DataField = "C3"
            Datagrid2.Columns.Add(thisCol3)

            thisCol4 = New BoundColumn
            thisCol4.HeaderText = strColumnName4
            thisCol4.DataField = "C4"
            Datagrid2.Columns.Add(thisCol4)

            Datagrid2.DataSource = oDataSet.Tables(0)


            ' DataBind uses the CurrentPageIndex the grid holds at this moment. It creates the row
            ' items that the count test below examines.
            Datagrid2.DataBind()

            ' With no rows, both the grid and the page label are hidden.
            If Datagrid2.Items.Count = 0 Then


                PageLabel2.Visible = False
                Datagrid2.Visible = False

                ' Criteria beginning with "1=2" come from a search that Search_Click rejected. The
                ' count label is therefore left blank instead of reporting no results.
                If Left(Session("ComponentAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application.Item(Session("Language") & " No Search Results")
                    NumFoundLabel2.ForeColor = Color.White
                End If

            Else

                ' PageCount comes from the bound rows and the grid's page size, giving text such
                ' as "Viewing Page 2 Of 5".
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = Color.White
                Datagrid2.Visible = True
                Dim intCurrentPage
                intCurrentPage = (Datagrid2.CurrentPageIndex + 1)
                Dim FirstIndex
                ' The row range assumes 20 rows per page. For example, page index 2 gives
                ' intCurrentPage 3 and FirstIndex 3*20-19 = 41. With 15 items on that page,
                ' LastIndex is 41+14 = 55, shown as "Displaying 41-55 Of" followed by the record
                ' count.
                FirstIndex = ((intCurrentPage * 20) - 19)
                Dim LastIndex
                LastIndex = ((FirstIndex) + (Datagrid2.Items.Count - 1))

                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstIndex & "-" & LastIndex & " " & Application.Item(Session("Language") & " Of") & " " & iCount
                NumFoundLabel2.ForeColor = Color.White
            End If

            ' The adapter is disposed and the recordset is closed only if still open. The
            ' recordset and business object references are then dropped.
            oAdapter.Dispose()
            If thisRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then
                thisRecordset.Close()
            End If
            thisRecordset = Nothing
            obj = Nothing

        End If

        ' The session page index is applied after the bind above. Search_Click stores "0" and
        ' zeroes the grid before calling here, so the two agree on a new search.
        If Not IsNothing(Session("ComponentAssociationsDatagrid2PageIndex")) Then

            Datagrid2.CurrentPageIndex = Session("ComponentAssociationsDatagrid2PageIndex")

        End If

        ' The highlighted row is stored as a row index on the current page. SelectedItem stays
        ' Nothing when that index has no row, so the gray highlight is applied only when the row
        ' exists.
        If Not IsNothing(Session("ComponentHighlightedModuleAssociationID")) Then

            Datagrid2.SelectedIndex = Session("ComponentHighlightedModuleAssociationID")
            If Not IsNothing(Datagrid2.SelectedItem) Then
                Datagrid2.SelectedItem.BackColor = Color.Gray
                Datagrid2.SelectedItem.ForeColor = Color.White
            End If
        End If

Skip:
    End Sub

End Class
