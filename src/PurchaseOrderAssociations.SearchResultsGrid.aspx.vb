Option Strict Off
Option Explicit On 

Imports System.Web.Mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills Datagrid2 with records of the module named in the session key
    ''' PurchaseOrderAssociationSearchEAModule, filtered by the criteria that Search_Click stored.
    ''' For that module it checks a read permission, then picks four columns aliased C1 to C4, their
    ''' localized headers and a sort order. It fetches rows through EasyAccess.biz, copies them into
    ''' a DataSet and rebuilds the grid columns from scratch. Finally it fills the paging and count
    ''' labels and restores a highlighted row. A module name that matches no branch leaves the grid
    ''' untouched.
    ''' </summary>
    Public Sub BindData2()
        Dim fld1Name, fld2Name, fld3Name, fld4Name As String
        Dim selectColumns As String
        ' Declaring these as late-bound Object lets dbProvider call EAGet with no compile-time
        ' type, which Option Strict Off permits.
        Dim dbProvider, sortOrder As Object
        Dim rst As ADODB.Recordset
        Dim col1 As ButtonColumn
        Dim col2, col3, col4 As BoundColumn
        Dim dataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim myDataSet As System.Data.DataSet
        Dim RecordCount, maxrows As Object
        ' first and last are the 1-based row numbers shown in NumFoundLabel2.
        Dim first, last As Integer
        ' Only when Tracing is "False" are errors routed to Err_Handler, which ends the method
        ' quietly. Otherwise errors surface to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim thisAppName As String
        Dim criteriaString As String

        rst = New ADODB.Recordset

        ' Without stored criteria there is nothing to show, so the labels are emptied and the grid
        ' is hidden.
        If IsNothing(Session("PurchaseOrderAssociationSearchCriteria")) = False Then
            criteriaString = Session("PurchaseOrderAssociationSearchCriteria")
        Else
            criteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            ' Disposing and hiding the grid leaves no rows from an earlier search on screen.
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If
        ' A missing module name hides the grid the same way. The permission failures below remove
        ' this key, so later rebinds end up here.
        If IsNothing(Session("PurchaseOrderAssociationSearchEAModule")) Then
            criteriaString = "1=2"
            NumFoundLabel2.Text = ""
            PageLabel2.Text = ""
            Datagrid2.Dispose()
            Datagrid2.Visible = False
            Exit Sub
        End If
        maxrows = Session("MaxRows")
        thisAppName = Session("PurchaseOrderAssociationSearchEAModule")
        ' Names are compared exactly, so stored values must match these spellings, including the
        ' lowercase l in "ProblemWorklog".
        If thisAppName = "Incident" Then
            ' Single quotes in the login ID are doubled before the check, so a'b is passed as
            ' a''b. Incident, Asset, Change, Contact, WhiteBoard, Survey and Project check their
            ' own read right. Every other branch except SLA checks a related module's right
            ' instead.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            ' Aliasing to C1 through C4 lets one fixed set of grid columns serve every module.
            ' Here C1 is IncidentID, because the key column is the module name plus "ID".
            selectColumns = thisAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            fld1Name = Application.Item(Session("Language") & " IncidentID")
            fld2Name = Application.Item(Session("Language") & " Summary")
            fld3Name = Application.Item(Session("Language") & " ContactID")
            fld4Name = Application.Item(Session("Language") & " Status")
            sortOrder = "IncidentID Desc"
            ' Wrapping the stored text keeps an Or inside it from escaping the extra filter. For
            ' example, "Status='Open' Or Status='New'" becomes "(Status='Open' Or Status='New')
            ' And IncidentID > 0".
            criteriaString = "(" & criteriaString & ")" & " And IncidentID > 0"
        End If
        ' Problem reads need the Incident right, and its criteria get no extra ID filter.
        If thisAppName = "Problem" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            fld1Name = Application.Item(Session("Language") & " ProblemID")
            fld2Name = Application.Item(Session("Language") & " Summary")
            fld3Name = Application.Item(Session("Language") & " ContactID")
            fld4Name = Application.Item(Session("Language") & " Status")
            sortOrder = "ProblemID Desc"
        End If
        ' KnownError also uses the Incident right and adds no ID filter.
        If thisAppName = "KnownError" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, Summary as C2, ContactID as C3, Status as C4"
            fld1Name = Application.Item(Session("Language") & " KnownErrorID")
            fld2Name = Application.Item(Session("Language") & " Summary")
            fld3Name = Application.Item(Session("Language") & " ContactID")
            fld4Name = Application.Item(Session("Language") & " Status")
            sortOrder = "KnownErrorID Desc"
        End If
        ' Incident, Asset, Component, Change and Task are the only modules whose criteria gain an
        ' ID > 0 filter.
        If thisAppName = "Asset" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, AssetName as C2, Asset as C3, Owner as C4"
            fld1Name = Application.Item(Session("Language") & " AssetID")
            fld2Name = Application.Item(Session("Language") & " Asset Name")
            fld3Name = Application.Item(Session("Language") & " Asset")
            fld4Name = Application.Item(Session("Language") & " Owner")
            sortOrder = "AssetID Desc"

            criteriaString = "(" & criteriaString & ")" & " And AssetID > 0"
        End If
        ' Component records are gated by the Asset read right.
        If thisAppName = "Component" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, Component as C2, ComponentName as C3, Status as C4"
            fld1Name = Application.Item(Session("Language") & " ComponentID")
            fld2Name = Application.Item(Session("Language") & " Component")
            fld3Name = Application.Item(Session("Language") & " Name")
            fld4Name = Application.Item(Session("Language") & " Status")
            sortOrder = "ComponentID Desc"
            criteriaString = "(" & criteriaString & ")" & " And ComponentID > 0"
        End If
        ' Change checks its own right. Its column order puts Status second and Summary last, the
        ' reverse of Incident.
        If thisAppName = "Change" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            fld1Name = Application.Item(Session("Language") & " ChangeID")
            fld2Name = Application.Item(Session("Language") & " Status")
            fld3Name = Application.Item(Session("Language") & " ContactID")
            fld4Name = Application.Item(Session("Language") & " Summary")
            sortOrder = "ChangeID Desc"
            criteriaString = "(" & criteriaString & ")" & " And ChangeID > 0"
        End If
        ' Task shares the Change layout and is gated by the Change right.
        If thisAppName = "Task" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, Status as C2, ContactID as C3, Summary as C4"
            fld1Name = Application.Item(Session("Language") & " TaskID")
            fld2Name = Application.Item(Session("Language") & " Status")
            fld3Name = Application.Item(Session("Language") & " ContactID")
            fld4Name = Application.Item(Session("Language") & " Summary")
            sortOrder = "TaskID Desc"
            criteriaString = "(" & criteriaString & ")" & " And TaskID > 0"
        End If
        ' Contact's key column is Contact_ID, built from the module name plus "_ID", while
        ' ContactID appears as the second column. Results sort ascending by ContactID rather than
        ' by the key.
        If thisAppName = "Contact" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "_ID as C1, ContactID as C2, FirstName as C3, LastName as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " ContactID")
            fld3Name = Application.Item(Session("Language") & " Firstname")
            fld4Name = Application.Item(Session("Language") & " LastName")
            sortOrder = "ContactID Asc"
        End If
        ' Company, and Site, BusinessUnit, Organization and Department below, are gated by the
        ' Contact read right and sorted ascending by name.
        If thisAppName = "Company" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, CompanyName as C2, City as C3, StateProv as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " CompanyName")
            fld3Name = Application.Item(Session("Language") & " City")
            fld4Name = Application.Item(Session("Language") & " State/Prov")
            sortOrder = "CompanyName Asc"
        End If
        ' Purchase orders are gated by the Requisition right and sorted by PurchaseOrder
        ' descending, not by their ID.
        If thisAppName = "PurchaseOrder" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Requisition Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, PurchaseOrder as C2, Status as C3, Supplier as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " PurchaseOrder")
            fld3Name = Application.Item(Session("Language") & " Status")
            fld4Name = Application.Item(Session("Language") & " Supplier")
            sortOrder = "PurchaseOrder Desc"
        End If
        ' KnowledgeBase columns do not follow the module-name pattern, so they are written out in
        ' full, keyed on KBID and gated by the Incident right.
        If thisAppName = "KnowledgeBase" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "KBID as C1, KBSummary as C2, KBStatus as C3, KBDescription as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Summary")
            fld3Name = Application.Item(Session("Language") & " Status")
            fld4Name = Application.Item(Session("Language") & " Description")
            sortOrder = "KBID Desc"
        End If
        ' WhiteBoard checks its own right and lists the highest IDs first.
        If thisAppName = "WhiteBoard" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read whiteboard Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "WhiteBoardID as C1, PostingDate as C2, Status as C3, Message as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Posting Date")
            fld3Name = Application.Item(Session("Language") & " Status")
            fld4Name = Application.Item(Session("Language") & " Message")
            sortOrder = "WhiteBoardID Desc"
        End If
        ' SLA is the only module here with no permission check, so any session that reaches this
        ' branch gets its rows.
        If thisAppName = "SLA" Then
            selectColumns = "SLAID as C1, SLAName as C2, Enabled as C3, EAModule as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " SLAName")
            fld3Name = Application.Item(Session("Language") & " Enabled")
            fld4Name = Application.Item(Session("Language") & " SLA Module")
            sortOrder = "SLAID Asc"
        End If
        ' The work-log modules share one layout: ID, date, agent and comments. The Incident,
        ' Problem and KnownError logs need the Incident right, while the Task and Change logs need
        ' the Change right.
        If thisAppName = "IncidentWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "WorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Worklog Date")
            fld3Name = Application.Item(Session("Language") & " Agent")
            fld4Name = Application.Item(Session("Language") & " Comments")
            sortOrder = "WorkLogID Desc"
        End If
        If thisAppName = "TaskWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "TaskWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Worklog Date")
            fld3Name = Application.Item(Session("Language") & " Agent")
            fld4Name = Application.Item(Session("Language") & " Comments")
            sortOrder = "TaskWorkLogID Desc"
        End If
        If thisAppName = "ChangeWorkLog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Change Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "ChangeWorkLogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " WorkLogDate")
            fld3Name = Application.Item(Session("Language") & " Agent")
            fld4Name = Application.Item(Session("Language") & " Comments")
            sortOrder = "ChangeWorkLogID Desc"
        End If
        If thisAppName = "ProblemWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "ProblemWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " WorkLogDate")
            fld3Name = Application.Item(Session("Language") & " Agent")
            fld4Name = Application.Item(Session("Language") & " Comments")
            sortOrder = "ProblemWorklogID Desc"
        End If
        If thisAppName = "KnownErrorWorklog" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = "KnownErrorWorklogID as C1, WorkLogDate as C2, Agent as C3, Comments as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " WorkLogDate")
            fld3Name = Application.Item(Session("Language") & " Agent")
            fld4Name = Application.Item(Session("Language") & " Comments")
            sortOrder = "KnownErrorWorklogID Desc"
        End If
        ' Survey checks its own right and sorts ascending by SurveyID.
        If thisAppName = "Survey" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", thisAppName) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Survey Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, SurveyName as C2, SurveyStatus as C3, SurveyModule as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " SurveyName")
            fld3Name = Application.Item(Session("Language") & " Status")
            fld4Name = Application.Item(Session("Language") & " Module")
            sortOrder = "SurveyID Asc"
        End If
        ' Site, BusinessUnit, Organization and Department all show the parent company as C3.
        If thisAppName = "Site" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, SiteName as C2, CompanyName as C3, BusinessUnitName as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Parent Company")
            fld4Name = Application.Item(Session("Language") & " BusinessUnitName")
            sortOrder = "SiteName Asc"
        End If
        If thisAppName = "BusinessUnit" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, BusinessUnitName as C2, CompanyName as C3, StreetAddress as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Parent Company")
            fld4Name = Application.Item(Session("Language") & " Street Address")
            sortOrder = "BusinessUnitName Asc"
        End If

        If thisAppName = "Organization" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, OrganizationName as C2, CompanyName as C3, BusinessUnitName as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Parent Company")
            fld4Name = Application.Item(Session("Language") & " BusinessUnitName")
            sortOrder = "OrganizationName Asc"
        End If
        If thisAppName = "Department" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Contact Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, DepartmentName as C2, CompanyName as C3, BusinessUnitName as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Parent Company")
            fld4Name = Application.Item(Session("Language") & " Parent Business Unit")
            sortOrder = "DepartmentName Asc"
        End If
        ' The permission is checked under the literal "Project", which equals thisAppName in this
        ' branch.
        If thisAppName = "Project" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Project Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, ProjectName as C2, ProjectType as C3, Status as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Type")
            fld4Name = Application.Item(Session("Language") & " Status")
            sortOrder = "ProjectName Asc"
        End If
        ' Software is gated by the Asset read right.
        If thisAppName = "Software" Then
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Asset Information") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Session.Remove("PurchaseOrderAssociationSearchEAModule")
                Exit Sub
            End If
            selectColumns = thisAppName & "ID as C1, SoftwareName as C2, Description as C3, Publisher as C4"
            fld1Name = Application.Item(Session("Language") & " ID")
            fld2Name = Application.Item(Session("Language") & " Name")
            fld3Name = Application.Item(Session("Language") & " Description")
            fld4Name = Application.Item(Session("Language") & " Publisher")
            sortOrder = "SoftwareName Asc"
        End If
        ' A module name that matches no branch leaves selectColumns as Nothing, which VB treats as
        ' equal to "". The method then returns without touching the grid or its labels.
        If selectColumns = "" Then
            Exit Sub
        End If
        ' Every path that reaches here matched a module branch, so thisAppName is non-blank.
        If Trim(thisAppName) <> "" Then
            dbProvider = CreateObject("EasyAccess.biz")
            ' The component receives the module, column list, WHERE text, the MaxRows session
            ' value, the sort order and the login details. Its returned ADODB Recordset is the
            ' only source of rows for the grid.
            rst = dbProvider.EAGet(thisAppName, selectColumns, criteriaString, Session("MaxRows"), sortOrder, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' This count is taken from the recordset before the copy and becomes the total shown
            ' in the "Displaying x - y of N" label.
            RecordCount = rst.RecordCount
            dataAdapter = New System.Data.OleDb.OleDbDataAdapter
            myDataSet = New System.Data.DataSet
            ' This OleDbDataAdapter.Fill overload copies an ADO Recordset into a DataTable named
            ' Results. Because the DataSet starts empty, Tables(0) below is that table.
            dataAdapter.Fill(myDataSet, rst, "Results")
            ' Columns are added in code on every call, so clearing them first prevents duplicates
            ' across postbacks.
            Datagrid2.Columns.Clear()
            ' Keying by C1 puts each row's record ID into DataKeys, where a click handler can read
            ' it.
            Datagrid2.DataKeyField = "C1"
            col1 = New ButtonColumn
            col1.HeaderText = fld1Name
            col1.DataTextField = "C1"
            ' Clicking the blue ID link raises the grid's item command with this name, which
            ' identifies it as a record selection.
            col1.CommandName = "C1_Click"
            col1.ItemStyle.ForeColor = System.Drawing.Color.Blue
            Datagrid2.Columns.Add(col1)

            ' Columns C2 to C4 are plain text bound to the aliased fields and headed by the
            ' localized labels chosen above.
            col2 = New BoundColumn
            col2.HeaderText = fld2Name
            col2.DataField = "C2"
            Datagrid2.Columns.Add(col2)

            col3 = New BoundColumn
            col3.HeaderText = fld3Name
            col3.DataField = "C3"
            Datagrid2.Columns.Add(col3)

            col4 = New BoundColumn
            col4.HeaderText = fld4Name
            col4.DataField = "C4"
            Datagrid2.Columns.Add(col4)

            ' Binding only after all columns exist lets each one find its field in the Results
            ' table.
            Datagrid2.DataSource = myDataSet.Tables(0)
            Datagrid2.DataBind()

            ' An empty result hides both the grid and the page label.
            If Datagrid2.Items.Count = 0 Then
                PageLabel2.Visible = False
                Datagrid2.Visible = False

                ' Search_Click stores "1=2" after rejecting criteria. That text matches no rows,
                ' so in that case the "no records found" message is left blank rather than shown.
                If Left(Session("PurchaseOrderAssociationSearchCriteria"), 3) = "1=2" Then
                    NumFoundLabel2.Text = ""
                Else
                    NumFoundLabel2.Text = Application.Item(Session("Language") & " No Records found that meet this criteria")
                End If
            Else
                ' CurrentPageIndex is zero-based, hence the +1, so the third of five pages reads
                ' "Viewing Page 3 of 5".
                PageLabel2.Text = Application.Item(Session("Language") & " Viewing Page") & " " & Datagrid2.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " of ") & " " & Datagrid2.PageCount
                PageLabel2.Visible = True
                Datagrid2.Visible = True

                'calculate the 'first' of 'last' record to view
                first = (Datagrid2.CurrentPageIndex + 1) * 20 - 19
                ' first counts 20 rows per page, and last adds the rows actually shown. With
                ' CurrentPageIndex 2, first = 3*20-19 = 41, and 15 items on that page give last =
                ' 41+15-1 = 55.
                last = first + Datagrid2.Items.Count - 1

                ' The total comes from the recordset count rather than the grid, and the module
                ' name is inserted untranslated.
                NumFoundLabel2.Text = Application.Item(Session("Language") & " Displaying") & " " & first & " - " & last & " " & Application.Item(Session("Language") & " of ") & " " & RecordCount & " " & thisAppName & " " & Application.Item(Session("Language") & "  Records Found")

                NumFoundLabel2.ForeColor = System.Drawing.Color.Black
            End If

            dataAdapter.Dispose()

            dbProvider = Nothing
        End If
        'Highlight the row that was selected and give it a gray color
        If IsNothing(Session("PurchaseOrderHighlightedModuleAssociationID")) = False AndAlso CInt(Session("PurchaseOrderHighlightedModuleAssociationID")) < Datagrid2.Items.Count Then
            ' The session value is a row index within the current page. The count check above
            ' keeps it below Items.Count, so SelectedItem exists before it is painted gray with
            ' white text.
            Datagrid2.SelectedIndex = Session("PurchaseOrderHighlightedModuleAssociationID")
            Datagrid2.SelectedItem.BackColor = System.Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
' The normal path also falls through to this label. With no statements after it, a trapped error
' simply ends the method, leaving the grid in whatever state it had reached.
Err_Handler:
    End Sub

End Class
