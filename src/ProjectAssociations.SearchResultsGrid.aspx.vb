Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Fills Datagrid2 with records from the module named in session key
    ''' ProjectAssociationSearchEAModule, filtered by the where clause Search_Click stored in
    ''' ProjectAssociationSearchCriteria. One If block per known module checks read permission,
    ''' sometimes against a parent module, then sets a four-column select list aliased C1 to C4,
    ''' localized headers and a sort order. The rows come from EasyAccess.biz EAGet as an ADO
    ''' recordset and are loaded into a DataSet. The grid columns are then rebuilt, the page and
    ''' count labels written, and a row index saved in session is highlighted again.
    ''' </summary>
    Sub BindData2()
        ' When session Tracing is "False", any runtime error jumps to ErrorHandler at the end and
        ' the method returns quietly, leaving the grid as far as it got.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim OrderByString As Object

        Dim objRecordset As New ADODB.Recordset
        Dim EAObject As Object
        Dim ColumnID, ColumnSummary, ColumnContactID, ColumnStatus, ColumnString As String
        Dim MaxRows As Object
        Dim EAModuleString As String
        Dim Datagrid2Column2, Datagrid2Column3, Datagrid2Column4 As BoundColumn
        Dim ButtonColumn As ButtonColumn
        Dim DefaultSearchCriteriaString As String

        ' No stored criteria means no search has run yet. The labels are blanked and the grid
        ' disposed without binding; the 1=2 assigned here is not used, because the method exits.
        If Not IsNothing(Session("ProjectAssociationSearchCriteria")) Then
            DefaultSearchCriteriaString = Session("ProjectAssociationSearchCriteria")
        Else
            DefaultSearchCriteriaString = "1=2"
            NumFoundLabel2.text = ""
            PageLabel2.text = ""
            Datagrid2.dispose()
            Exit Sub
        End If
        ' A module name is required as well. Permission failures below remove this key, so later
        ' calls stop here until it is set again.
        If IsNothing(Session("ProjectAssociationSearchEAModule")) Then
            DefaultSearchCriteriaString = "1=2"
            NumFoundLabel2.text = ""
            PageLabel2.text = ""
            Datagrid2.dispose()
            Exit Sub
        End If
        ' MaxRows starts from the session setting but is overwritten with the fetched record count
        ' before it is shown as the total in NumFoundLabel2.
        MaxRows = Session("MaxRows")

        EAModuleString = Session("ProjectAssociationSearchEAModule")
        ' Every module block follows one pattern. It checks read permission with single quotes in
        ' the login ID doubled (O'Neil becomes O''Neil), shows a localized message and drops the
        ' module key on denial, and otherwise sets the select list, the four header texts and the
        ' sort order. Header texts are Application entries keyed by the session language followed
        ' by a space and the label.
        If EAModuleString = "Incident" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " IncidentID")
            ColumnSummary = Application.Item(Session("Language") & " Summary")
            ColumnContactID = Application.Item(Session("Language") & " ContactID")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "IncidentID Desc"
            ' Wraps the stored clause and adds an ID filter. For example, 1=1 becomes (1=1) And
            ' IncidentID > 0. Only Incident, Asset, Component, Change and Task add such a filter.
            DefaultSearchCriteriaString = "(" & DefaultSearchCriteriaString & ") And IncidentID > 0"
        End If

        ' Problem records are gated by Incident permission, and the stored criteria are passed
        ' through unwrapped.
        If EAModuleString = "Problem" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If

            'Add Parameters to Query String

            ColumnString = EAModuleString & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " ProblemID")
            ColumnSummary = Application.Item(Session("Language") & " Summary")
            ColumnContactID = Application.Item(Session("Language") & " ContactID")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "ProblemID Desc"

        End If

        ' KnownError is also gated by Incident permission, and no ID filter is added.
        If EAModuleString = "KnownError" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If

            'Add Parameters to Query String

            ColumnString = EAModuleString & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " KnownErrorID")
            ColumnSummary = Application.Item(Session("Language") & " Summary")
            ColumnContactID = Application.Item(Session("Language") & " ContactID")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "KnownErrorID Desc"

        End If



        ' Asset shows name, asset and owner in place of summary, contact and status, and adds
        ' AssetID > 0 to the criteria.
        If EAModuleString = "Asset" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            ColumnID = Application.Item(Session("Language") & " AssetID")
            ColumnSummary = Application.Item(Session("Language") & " Asset Name")
            ColumnContactID = Application.Item(Session("Language") & " Asset")
            ColumnStatus = Application.Item(Session("Language") & " Owner")
            OrderByString = "AssetID Desc"
            DefaultSearchCriteriaString = "(" & DefaultSearchCriteriaString & ") And AssetID > 0"
        End If

        ' Component is gated by Asset permission but selects from its own module name.
        If EAModuleString = "Component" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " ComponentID")
            ColumnSummary = Application.Item(Session("Language") & " Component")
            ColumnContactID = Application.Item(Session("Language") & " Name")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "ComponentID Desc"
            DefaultSearchCriteriaString = "(" & DefaultSearchCriteriaString & ") And ComponentID > 0"
        End If

        ' Change puts Status in C2 and Summary in C4, and the headers are swapped to match, so the
        ' Summary header sits on the fourth column.
        If EAModuleString = "Change" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            ColumnID = Application.Item(Session("Language") & " ChangeID")
            ColumnSummary = Application.Item(Session("Language") & " Status")
            ColumnContactID = Application.Item(Session("Language") & " ContactID")
            ColumnStatus = Application.Item(Session("Language") & " Summary")
            OrderByString = "ChangeID Desc"
            DefaultSearchCriteriaString = "(" & DefaultSearchCriteriaString & ") And ChangeID > 0"
        End If
        ' Task is gated by Change permission and uses the same column layout as Change.
        If EAModuleString = "Task" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            ColumnID = Application.Item(Session("Language") & " TaskID")
            ColumnSummary = Application.Item(Session("Language") & " Status")
            ColumnContactID = Application.Item(Session("Language") & " ContactID")
            ColumnStatus = Application.Item(Session("Language") & " Summary")
            OrderByString = "TaskID Desc"
            DefaultSearchCriteriaString = "(" & DefaultSearchCriteriaString & ") And TaskID > 0"
        End If


        ' Contact's key column has an underscore (Contact_ID), unlike the ModuleID pattern of the
        ' other blocks. Its rows sort ascending by ContactID.
        If EAModuleString = "Contact" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " ContactID")
            ColumnContactID = Application.Item(Session("Language") & " Firstname")
            ColumnStatus = Application.Item(Session("Language") & " LastName")
            OrderByString = "ContactID Asc"
        End If
        ' Company, and Site, BusinessUnit, Organization and Department below, are all gated by
        ' Contact permission.
        If EAModuleString = "Company" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " CompanyName")
            ColumnContactID = Application.Item(Session("Language") & " City")
            ColumnStatus = Application.Item(Session("Language") & " State/Prov")
            OrderByString = "CompanyName Asc"
        End If

        ' Purchase orders sort descending by the PurchaseOrder column rather than by the ID.
        If EAModuleString = "PurchaseOrder" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Purchase Order Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " PurchaseOrder")
            ColumnContactID = Application.Item(Session("Language") & " Status")
            ColumnStatus = Application.Item(Session("Language") & " Supplier")
            OrderByString = "PurchaseOrder Desc"
        End If

        ' KnowledgeBase uses a fixed KB-prefixed select list instead of one built from the module
        ' name, and is gated by Incident permission.
        If EAModuleString = "KnowledgeBase" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Summary")
            ColumnContactID = Application.Item(Session("Language") & " Status")
            ColumnStatus = Application.Item(Session("Language") & " Description")
            OrderByString = "KBID Desc"
        End If

        ' WhiteBoard also uses a fixed select list, with the posting date shown second.
        If EAModuleString = "WhiteBoard" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Posting Date")
            ColumnContactID = Application.Item(Session("Language") & " Status")
            ColumnStatus = Application.Item(Session("Language") & " Message")
            OrderByString = "WhiteBoardID Desc"
        End If


        ' SLA has no permission check, so any user with the module key set reaches the fetch.
        If EAModuleString = "SLA" Then
            'Add Parameters to Query String
            ColumnString = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " SLAName")
            ColumnContactID = Application.Item(Session("Language") & " Enabled")
            ColumnStatus = Application.Item(Session("Language") & " SLA Module")
            OrderByString = "SLAID Asc"
        End If

        ' Each work log module uses the same date, agent and comments layout; its permission comes
        ' from the parent area (Incident here, Change for task and change logs).
        If EAModuleString = "IncidentWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Worklog Date")
            ColumnContactID = Application.Item(Session("Language") & " Agent")
            ColumnStatus = Application.Item(Session("Language") & " Comments")
            OrderByString = "WorkLogID Desc"

        End If

        If EAModuleString = "TaskWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Worklog Date")
            ColumnContactID = Application.Item(Session("Language") & " Agent")
            ColumnStatus = Application.Item(Session("Language") & " Comments")
            OrderByString = "TaskWorkLogID Desc"

        End If

        If EAModuleString = "ChangeWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " WorkLogDate")
            ColumnContactID = Application.Item(Session("Language") & " Agent")
            ColumnStatus = Application.Item(Session("Language") & " Comments")
            OrderByString = "ChangeWorkLogID Desc"
        End If

        ' The module name here must match ProblemWorklog exactly as written, with a lower-case l,
        ' for this block to apply.
        If EAModuleString = "ProblemWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " WorkLogDate")
            ColumnContactID = Application.Item(Session("Language") & " Agent")
            ColumnStatus = Application.Item(Session("Language") & " Comments")
            OrderByString = "ProblemWorklogID Desc"
        End If

        If EAModuleString = "KnownErrorWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " WorkLogDate")
            ColumnContactID = Application.Item(Session("Language") & " Agent")
            ColumnStatus = Application.Item(Session("Language") & " Comments")
            OrderByString = "KnownErrorWorklogID Desc"
        End If

        ' Surveys are gated by their own module permission and sort ascending by SurveyID.
        If EAModuleString = "Survey" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", EAModuleString) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Survey module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " SurveyName")
            ColumnContactID = Application.Item(Session("Language") & " Status")
            ColumnStatus = Application.Item(Session("Language") & " Module")
            OrderByString = "SurveyID Asc"
        End If

        ' Site and the organisational units that follow show their parent company in C3 and sort
        ' by name ascending.
        If EAModuleString = "Site" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Parent Company")
            ColumnStatus = Application.Item(Session("Language") & " BusinessUnitName")
            OrderByString = "SiteName Asc"
        End If
        If EAModuleString = "BusinessUnit" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Parent Company")
            ColumnStatus = Application.Item(Session("Language") & " Street Address")
            OrderByString = "BusinessUnitName Asc"
        End If
        If EAModuleString = "Organization" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Parent Company")
            ColumnStatus = Application.Item(Session("Language") & " BusinessUnitName")
            OrderByString = "OrganizationName Asc"
        End If
        If EAModuleString = "Department" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Parent Company")
            ColumnStatus = Application.Item(Session("Language") & " Parent Business Unt")
            OrderByString = "DepartmentName Asc"
        End If
        ' Project is gated by its own permission and sorts by ProjectName ascending.
        If EAModuleString = "Project" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Type")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "ProjectName Asc"
        End If
        If EAModuleString = "Project" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Type")
            ColumnStatus = Application.Item(Session("Language") & " Status")
            OrderByString = "ProjectName Asc"
        End If

        ' Software is gated by Asset permission.
        If EAModuleString = "Software" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("ProjectAssociationSearchEAModule")
                Exit Sub
            End If
            'Add Parameters to Query String
            ColumnString = EAModuleString & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            ColumnID = Application.Item(Session("Language") & " ID")
            ColumnSummary = Application.Item(Session("Language") & " Name")
            ColumnContactID = Application.Item(Session("Language") & " Description")
            ColumnStatus = Application.Item(Session("Language") & " Publisher")
            OrderByString = "SoftwareName Asc"
        End If

        ' A module name that no block recognises leaves ColumnString empty. The method then
        ' returns before any fetch, and the grid and labels keep their previous content.
        If ColumnString = "" Then Exit Sub

        If Trim(EAModuleString).Length <> 0 Then
            'Use EasyAccess object to get objRecordset
            EAObject = CreateObject("EasyAccess.biz")
            ' EAGet receives the module, the aliased select list, the combined where clause, the
            ' session row limit, the sort order and the caller's login type, ID and session ID,
            ' and returns an ADO recordset.
            objRecordset = EAObject.EAGet(EAModuleString, ColumnString, DefaultSearchCriteriaString, Session("MaxRows"), OrderByString, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' RecordCount of the fetched set becomes the total shown in the Displaying label, so
            ' it is capped by whatever limit EAGet applied.
            MaxRows = objRecordset.RecordCount
            Dim objCommand1 As New System.Data.OleDb.OleDbDataAdapter()
            Dim objDataSet1 As New System.Data.DataSet()
            '--- ADO.NET VB code ------
            objCommand1.Fill(objDataSet1, objRecordset, "Results")

            ' Columns are rebuilt on every call, because the headers and data differ per module;
            ' without Clear each bind would append another four columns.
            Datagrid2.Columns.Clear()
            ' Setting C1 as the key makes DataKeys hold each row's record ID, whatever the
            ' module's real key column is called.
            Datagrid2.DataKeyField = "C1"

            ButtonColumn = New ButtonColumn()
            ButtonColumn.HeaderText = ColumnID
            ButtonColumn.DataTextField = "C1"
            ' Clicking an ID cell raises the grid's ItemCommand with CommandName C1_Click.
            ButtonColumn.CommandName = "C1_Click"
            ButtonColumn.ItemStyle.ForeColor = Drawing.Color.Blue
            Datagrid2.Columns.Add(ButtonColumn)

            Datagrid2Column2 = New BoundColumn()
            Datagrid2Column2.HeaderText = ColumnSummary
            Datagrid2Column2.DataField = "C2"
            Datagrid2.Columns.Add(Datagrid2Column2)

            Datagrid2Column3 = New BoundColumn()
            Datagrid2Column3.HeaderText = ColumnContactID
            Datagrid2Column3.DataField = "C3"
            Datagrid2.Columns.Add(Datagrid2Column3)

            Datagrid2Column4 = New BoundColumn()
            Datagrid2Column4.HeaderText = ColumnStatus
            Datagrid2Column4.DataField = "C4"
            Datagrid2.Columns.Add(Datagrid2Column4)

            ' The page index comes from session, where Search_Click writes "0", so a new search
            ' starts on the first page while paging keeps its place.
            If IsNothing(Session("ProjectAssociationsDatagrid2PageIndex")) = False Then
                Datagrid2.currentPageIndex = Session("ProjectAssociationsDatagrid2PageIndex")
            End If
            Datagrid2.DataSource = objDataSet1.Tables(0)
            Datagrid2.DataBind()
            ' An empty result hides both the grid and the page label.
            If Datagrid2.Items.Count = 0 Then
                'No records were found
                PageLabel2.Visible = False
                Datagrid2.Visible = False
                ' A criterion starting with 1=2 was stored by Search_Click as invalid, so the
                ' count label stays blank instead of saying that no records matched.
                If Left(Session("ProjectAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.text = ""
                Else
                    NumFoundLabel2.text = Application.Item(Session("Language") & " No Records found that meet this criteria")
                    NumFoundLabel2.ForeColor = Drawing.Color.White
                End If
            Else
                ' Produces text such as Viewing Page 2 Of 5, turning the zero-based
                ' CurrentPageIndex into a one-based page number.
                PageLabel2.text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                PageLabel2.ForeColor = Drawing.Color.White
                Datagrid2.Visible = True
                Dim FirstRecord As Integer
                Dim LastRecord As Integer
                ' The formula uses a fixed 20 rows per page. Page index 1 gives (2 * 20) - 19 =
                ' 21, and with 7 items on that page LastRecord is 21 + 7 - 1 = 27.
                FirstRecord = ((Datagrid2.CurrentPageIndex + 1) * 20) - 19
                LastRecord = FirstRecord + Datagrid2.Items.Count - 1
                ' Example output: Displaying 21-27 Of 27, where the last number is the fetched
                ' record count.
                NumFoundLabel2.text = Application.Item(Session("Language") & " Displaying") & " " & FirstRecord & "-" & LastRecord & " " & Application.Item(Session("Language") & " Of") & " " & MaxRows
                NumFoundLabel2.ForeColor = Drawing.Color.White
            End If

            ' The recordset is closed only if it is still open, and then the COM references are
            ' released.
            objCommand1.Dispose()
            If objRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then objRecordset.Close()
            objRecordset = Nothing
            EAObject = Nothing
        End If

        ' The saved index is applied only when it is below the current item count. CInt converts
        ' the session value, so a stored 3 highlights the fourth row, and an index past the end of
        ' a shorter result is ignored.
        If IsNothing(Session("ProjectHighlightedModuleAssociationID")) = False AndAlso CInt(Session("ProjectHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
            Datagrid2.SelectedIndex = Session("ProjectHighlightedModuleAssociationID")
            ' The selected row is shown gray with white text, set directly on the item after
            ' SelectedIndex is assigned.
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
        End If


' Target of On Error GoTo; any trapped error lands here and the method ends without a message.
ErrorHandler:
    End Sub

End Class
